' Wraps the CVO accounting figures of a debt transfer bordereau sent to the ATM. Most state and
' behaviour live in BaseBilanCvo. Instances come from two places: a BordereauTransDetteAtm object
' in memory, or a single database row. Load checks the code first, then ReadData runs the stored
' procedure, and the private row constructor builds the object. Serialization, copying and
' refreshing from a modified bordereau all hand off to base members.
#Region " Imports "

Imports System.Runtime.Serialization
Imports System.Security
Imports GallaTor.Data.SqlServer
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports Lordaren.InterServices.Data
Imports SqlParameter = Microsoft.Data.SqlClient.SqlParameter

#End Region

Namespace Objets

    ''' <summary>
    ''' Informations comptables d'un bordereau de dette CVO transmises à l'ATM.
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public NotInheritable Class BilanCvoBordereauTransDetteAtm
        Inherits BaseBilanCvo
        Implements ICopyable(Of BilanCvoBordereauTransDetteAtm)

#Region " Objets passifs "

        ''' <summary>
        ''' Builds the summary straight from an in-memory bordereau and passes it unchanged to the
        ''' base constructor.
        ''' </summary>
        Public Sub New(ByVal bord As BordereauTransDetteAtm)
            MyBase.New(bord)
        End Sub

        ''' <summary>
        ''' This constructor is private, so a row-based instance can only come from Load, after its
        ''' code check and its null-row check.
        ''' </summary>
        Private Sub New( _
                ByVal dRow As DataRow, _
                ByVal rowPosition As Integer _
                )
            MyBase.New(dRow, rowPosition)
        End Sub

#End Region

#Region " Objets sérialisés "

#Region " Sérialisation / Désérialisation "

        ''' <summary>
        ''' The class adds no fields, so the base writes all of the serialized state.
        ''' </summary>
        <SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' This deserialization constructor is the counterpart of GetObjectData. Both must stay in
        ''' step with the base.
        ''' </summary>
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

#End Region

        ''' <summary>
        ''' A null writer is rejected here before any base serialization starts.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)
            If (writer Is Nothing) Then Throw New ArgumentNullException("writer")
            MyBase.InternalSerializeOwnedData(writer, context)
        End Sub

#End Region

#Region " Réplicabilité de l'objet "

        ''' <summary>
        ''' DirectCast only works if CopyCore returns this exact type. Any other type throws
        ''' InvalidCastException.
        ''' </summary>
        Public Overloads Function Copy() As BilanCvoBordereauTransDetteAtm Implements ICopyable(Of BilanCvoBordereauTransDetteAtm).Copy
            Return DirectCast(CopyCore(), BilanCvoBordereauTransDetteAtm)
        End Function

#End Region

        ''' <summary>
        ''' Retourne le code du bordereau de transfert de la dette CVO.
        ''' </summary>
        ''' <value><see cref="System.Int32"/></value>
        ''' <remarks></remarks>
        Public ReadOnly Property CodeBordereauTransDetteAtm() As Integer
            Get
                ' The bordereau code is the base's CodeExterne, not a separate field.
                Return CodeExterne
            End Get
        End Property

        ''' <summary>
        ''' Mise à jour des informations de la instance.
        ''' </summary>
        ''' <param name="bord">Bordereau.</param>
        ''' <remarks></remarks>
        Friend Overloads Sub IntegrerModificationBordereau(ByVal bord As BordereauTransDetteAtm)
            ' A null bordereau throws at once. Otherwise the base refreshes its values from it.
            If (bord Is Nothing) Then Throw New ArgumentNullException("bord")

            IntegrerModificationParent(bord)
        End Sub

        Private Shared Function ReadData( _
                ByVal cdBordereauTransDetteAtm As Integer _
                ) As DataRow
            ' Reads one row through the stored procedure. Load handles the case where no row comes
            ' back.
            Return InterServicesDataWorker.NewInstance.GetDataRow( _
                CommandType.StoredProcedure, _
                "dbo.sp_get_V_FAC_BILAN_CVO_TransfertDetteAtm", _
                New SqlParameter("@CdTransfertDetteAtm", cdBordereauTransDetteAtm))
        End Function

        ''' <summary>
        ''' Retourne un objet de type <see cref="BilanCvoBordereauTransDetteAtm"/>.
        ''' </summary>
        ''' <param name="cdBordereauTransDetteAtm">Code du bordereau de transfert de la dette CVO.</param>
        ''' <returns>Objet <see cref="BilanCvoBordereauTransDetteAtm"/>.</returns>
        ''' <remarks></remarks>
        Public Shared Function Load( _
                ByVal cdBordereauTransDetteAtm As Integer _
                ) As BilanCvoBordereauTransDetteAtm
            ' A code of zero or less returns Nothing without touching the database. For example,
            ' Load(0) or Load(-5) runs no query.
            If (cdBordereauTransDetteAtm <= 0) Then Return Nothing

            Dim dRow As DataRow = ReadData(cdBordereauTransDetteAtm)
            ' A code with no matching row also gives Nothing, so callers must test the result.
            If (dRow Is Nothing) Then Return Nothing

            Return New BilanCvoBordereauTransDetteAtm(dRow, 1)
        End Function

    End Class

End Namespace
