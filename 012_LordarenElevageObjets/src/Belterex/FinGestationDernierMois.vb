' Holds the same end-of-gestation data as FinGestation, but reads it through a separate procedure
' that takes only the mother's identifier. Each call fetches a single row per mother, and no date
' is part of the key. Load and ReloadDataRow both go through ReadData. BaseFinGestation carries
' every field and its serialization, so this class adds only the query and the type label.
Imports Lordaren.Belterex.Data
Imports GallaTor.Objets.Core
Imports GallaTor.FastSerializer
Imports Microsoft.Data.SqlClient
Imports System.Runtime.Serialization

Namespace Belterex

    <Serializable()> _
    Public NotInheritable Class FinGestationDernierMois
        Inherits BaseFinGestation
        Implements ICopyable(Of FinGestationDernierMois)

#Region " Constructors "

        ''' <summary>
        ''' Row constructor used only by Load, always with position 1.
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
        ''' There is no deserialize override here, so any field added to this class would need one
        ''' that reads it back in the written order.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)
            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            MyBase.InternalSerializeOwnedData(writer, context)
            ' Pas besoin d'étendre la sérialisation pour cette classe, la classe de base possède l'ensemble des propriétés.
        End Sub

        Public Shadows Function Copy() As FinGestationDernierMois Implements ICopyable(Of FinGestationDernierMois).Copy
            Return DirectCast(MyBase.CopyCore(), FinGestationDernierMois)
        End Function

        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Fin de gestation d'un bovin (Dernier mois)"
            End Get
        End Property

        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            ' Aucune valeur suplémentaire
            MyBase.FillEntityFromDataRow(dRow, rowPosition)
        End Sub

        ''' <summary>
        ''' The reload passes only the mother. It therefore re-reads whatever row the procedure
        ''' gives for that mother at call time, with no date tying it to the end of gestation
        ''' already held.
        ''' </summary>
        Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
            Get
                Return ReadData(Me.NumeroMere)
            End Get
        End Property

        Private Shared Function ReadData(ByVal mere As IdentifiantBovin) As DataRow
            If mere Is Nothing Then Throw New ArgumentNullException("mere")
            ' The parameterless NewInstance is called without parentheses, which Visual Basic
            ' allows.
            Return BelterexDataWorker.NewInstance.GetDataRow(CommandType.StoredProcedure, "belterex.sp_get_FG_DERNIER_MOIS", New SqlParameter("@CpMere", mere.CodePays), New SqlParameter("@NumMere", mere.NumeroNational))
        End Function

#End Region

#Region " Shared "

        ''' <summary>
        ''' Shortcut that reduces a BaseBovin to its Numero.
        ''' </summary>
        Public Shared Shadows Function Load(ByVal mere As BaseBovin) As FinGestationDernierMois
            If mere Is Nothing Then Throw New ArgumentNullException("mere")
            Return Load(mere.Numero)
        End Function

        Public Shared Shadows Function Load(ByVal mere As IdentifiantBovin) As FinGestationDernierMois
            If mere Is Nothing Then Throw New ArgumentNullException("mere")
            Dim dtr As DataRow = ReadData(mere)
            ' A found row becomes the entity at position 1; otherwise the result is Nothing.
            If dtr IsNot Nothing Then Return New FinGestationDernierMois(dtr, 1)
            Return Nothing
        End Function

#End Region

    End Class

End Namespace
