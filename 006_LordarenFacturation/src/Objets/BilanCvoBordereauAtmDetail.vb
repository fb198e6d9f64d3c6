' Represents the CVO balance record tied to a BordereauAtmDetail, built on BaseBilanCvo. It can be
' created from a detail line, loaded by code through a stored procedure, or restored from a
' serialized stream. Data and serialization live in the base class; this class adds a typed copy,
' the code accessor and loading.
Imports Lordaren.InterServices.Data
Imports GallaTor.Data.SqlServer
Imports Microsoft.Data.SqlClient
Imports GallaTor.Objets.Core
Imports System.Security
Imports GallaTor.FastSerializer
Imports System.Runtime.Serialization
Namespace Objets
    <Serializable()>
    Public NotInheritable Class BilanCvoBordereauAtmDetail
        Inherits BaseBilanCvo
        Implements ICopyable(Of BilanCvoBordereauAtmDetail)

#Region " Constructeurs "

        'Constructeur fondamental, toujours appelé par défaut
        Public Sub New(bord As BordereauAtmDetail)
            ' The detail line goes straight to the base constructor.
            MyBase.New(bord)
        End Sub

        'Constructeur utilisé pour le clonage
        Private Sub New(dRow As DataRow, rowPosition As Integer)
            ' Load calls this constructor with row position 1.
            MyBase.New(dRow, rowPosition)
        End Sub


        'Constructeur utilisé lors de la désérialization
        Private Sub New(info As SerializationInfo, context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        <SecurityCritical()>
        Public Overrides Sub GetObjectData(info As SerializationInfo, context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region " Sérialisation  "

        ''' <summary>
        ''' Serializes only the base data, so the stream layout is the base class's layout.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(writer As SerializationWriter, context As Object)
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            MyBase.InternalSerializeOwnedData(writer, context)

        End Sub

#End Region

#Region " Méthodes publiques "

        Public Shadows Function Copy() As BilanCvoBordereauAtmDetail Implements ICopyable(Of BilanCvoBordereauAtmDetail).Copy
            ' CopyCore builds the copy, which is then cast to this type.
            Return DirectCast(MyBase.CopyCore(), BilanCvoBordereauAtmDetail)
        End Function

#End Region

#Region " Propriétés publiques "

        Public ReadOnly Property CodeBordereauAtmDetail() As Integer
            Get
                ' Returns the base CodeExterne.
                Return CodeExterne
            End Get
        End Property

#End Region

#Region " Méthodes amies "

        Friend Shadows Sub IntegrerModificationDetail(bord As BordereauAtmDetail)
            ' Rejects Nothing before the base class merges the detail's changes.
            If bord Is Nothing Then Throw New ArgumentNullException("bord")
            MyBase.IntegrerModificationParent(bord)
        End Sub

#End Region


#Region "chargement"

        Private Shared Function ReadData(cdBordereauATMDetail As Integer) As DataRow
            Dim dWork = InterServicesDataWorker.NewInstance()
            ' Runs the detail stored procedure with @CdBordereauATMDetail and returns one DataRow.
            Return dWork.GetDataRow(
                   CommandType.StoredProcedure, _
                   "dbo.sp_get_V_FAC_BILAN_CVO_BordereauATMDetail",
                   New SqlParameter("@CdBordereauATMDetail", cdBordereauATMDetail))
        End Function

        Public Shared Shadows Function Load(cdBordereauAtmDetail As Integer) As BilanCvoBordereauAtmDetail
            ' Codes of zero or less give Nothing without querying the database; a missing row also
            ' gives Nothing.
            If cdBordereauAtmDetail <= 0 Then Return Nothing
            Dim dr = BilanCvoBordereauAtmDetail.ReadData(cdBordereauAtmDetail)
            If dr Is Nothing Then Return Nothing
            Return New BilanCvoBordereauAtmDetail(dr, 1)

        End Function
#End Region
    End Class
End Namespace
