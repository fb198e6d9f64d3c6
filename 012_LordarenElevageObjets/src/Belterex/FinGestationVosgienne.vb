' Represents one end of gestation read through the V_RVG stored procedures; its type label names
' the Vosgienne breed. It mirrors FinGestation member for member: BaseFinGestation holds the
' fields and their serialization. Load fetches the row for an exact mother and end date.
' LoadDerniere calls a separate procedure with a limit date. ReloadDataRow re-reads through the
' same exact-date query as Load. Changes to the shared query pattern usually need to be made in
' both classes.
Imports Lordaren.Belterex.Data
Imports GallaTor.Objets.Core
Imports GallaTor.FastSerializer
Imports Microsoft.Data.SqlClient
Imports System.Runtime.Serialization

Namespace Belterex

    <Serializable()> _
    Public NotInheritable Class FinGestationVosgienne
        Inherits BaseFinGestation
        Implements ICopyable(Of FinGestationVosgienne)

#Region " Constructors "

        ''' <summary>
        ''' Row constructor used by Load and LoadDerniere, always with position 1.
        ''' </summary>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        <System.Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region " Implémentation de DataEntity "

        ''' <summary>
        ''' There is no deserialize override here. A field added to this class would need one that
        ''' reads it back in the same order it is written.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)
            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            MyBase.InternalSerializeOwnedData(writer, context)
            ' Pas besoin d'étendre la sérialisation pour cette classe, la classe de base possède l'ensemble des propriétés.
        End Sub

        Public Shadows Function Copy() As FinGestationVosgienne Implements ICopyable(Of FinGestationVosgienne).Copy
            Return DirectCast(MyBase.CopyCore(), FinGestationVosgienne)
        End Function

        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Fin de gestation d'un bovin (Race vosgienne)"
            End Get
        End Property

        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            ' Aucune valeur suplémentaire
            MyBase.FillEntityFromDataRow(dRow, rowPosition)
        End Sub

        ''' <summary>
        ''' Refreshes with the mother and end date this instance holds, which is the same key Load
        ''' uses.
        ''' </summary>
        Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
            Get
                Return ReadData(Me.NumeroMere, Me.DateFinGestation)
            End Get
        End Property

        Private Shared Function ReadData(ByVal mere As IdentifiantBovin, ByVal dtFinGestation As Date) As DataRow
            If mere Is Nothing Then Throw New ArgumentNullException("mere")
            ' The mother is sent as country code plus national number, together with the end date.
            ' Callers treat Nothing as no match.
            Return BelterexDataWorker.NewInstance.GetDataRow(CommandType.StoredProcedure, "belterex.sp_get_V_RVG_FG", New SqlParameter("@CpMere", mere.CodePays), New SqlParameter("@NumMere", mere.NumeroNational), New SqlParameter("@DtFinGestation", dtFinGestation))
        End Function

#End Region

#Region " Shared "

        ''' <summary>
        ''' BaseBovin shortcut that delegates with the animal's Numero.
        ''' </summary>
        Public Shared Shadows Function Load(ByVal mere As BaseBovin, ByVal dtFinGestation As Date) As FinGestationVosgienne
            If mere Is Nothing Then Throw New ArgumentNullException("mere")
            Return Load(mere.Numero, dtFinGestation)
        End Function

        Public Shared Shadows Function Load(ByVal mere As IdentifiantBovin, ByVal dtFinGestation As Date) As FinGestationVosgienne
            If mere Is Nothing Then Throw New ArgumentNullException("mere")
            Dim dtr As DataRow = ReadData(mere, dtFinGestation)
            ' A found row becomes the entity at position 1; no row gives Nothing.
            If dtr IsNot Nothing Then Return New FinGestationVosgienne(dtr, 1)
            Return Nothing
        End Function

        ''' <summary>
        ''' Each BaseBovin overload reduces the animal to its Numero before delegating to the
        ''' matching IdentifiantBovin overload.
        ''' </summary>
        Public Shared Function LoadDerniere(ByVal mere As BaseBovin) As FinGestationVosgienne
            If mere Is Nothing Then Throw New ArgumentNullException("mere")
            Return LoadDerniere(mere.Numero)
        End Function

        Public Shared Function LoadDerniere(ByVal mere As BaseBovin, ByVal dtLimite As Date) As FinGestationVosgienne
            If mere Is Nothing Then Throw New ArgumentNullException("mere")
            Return LoadDerniere(mere.Numero, dtLimite)
        End Function

        ''' <summary>
        ''' Uses Date.Now, the local current time, as the limit passed on.
        ''' </summary>
        Public Shared Function LoadDerniere(ByVal mere As IdentifiantBovin) As FinGestationVosgienne
            If mere Is Nothing Then Throw New ArgumentNullException("mere")
            Return LoadDerniere(mere, Date.Now)
        End Function

        Public Shared Function LoadDerniere(ByVal mere As IdentifiantBovin, ByVal dtLimite As Date) As FinGestationVosgienne
            If mere Is Nothing Then Throw New ArgumentNullException("mere")
            ' Queries the V_RVG procedure for the latest end of gestation directly instead of
            ' going through ReadData, and passes dtLimite as @DtLimite. The result is Nothing when
            ' no row comes back.
            Dim dtr As DataRow = BelterexDataWorker.NewInstance().GetDataRow(CommandType.StoredProcedure, "belterex.sp_get_V_RVG_FG_DerniereFg", New SqlParameter("@CpMere", mere.CodePays), New SqlParameter("@NumMere", mere.NumeroNational), New SqlParameter("@DtLimite", dtLimite))
            If dtr IsNot Nothing Then Return New FinGestationVosgienne(dtr, 1)
            Return Nothing
        End Function

#End Region

    End Class

End Namespace
