' Represents the CVO balance record tied to a BordereauAtm, built on BaseBilanCvo. It can be
' created from a BordereauAtm, loaded by code through a stored procedure, or restored from a
' serialized stream. The base class holds all data and serialization; this class adds a typed
' copy, the code accessor and loading.
Imports Lordaren.InterServices.Data
Imports GallaTor.Data.SqlServer
Imports Microsoft.Data.SqlClient
Imports GallaTor.Objets.Core
Imports System.Security
Imports GallaTor.FastSerializer
Imports System.Runtime.Serialization
Namespace Objets
    <Serializable()>
    Public NotInheritable Class BilanCvoBordereauAtm
        Inherits BaseBilanCvo
        Implements ICopyable(Of BilanCvoBordereauAtm)

#Region " Constructeurs "

        'Constructeur fondamental, toujours appelé par défaut
        Public Sub New(bord As BordereauAtm)
            ' The BordereauAtm goes straight to the base constructor.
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
        ''' Adds nothing after the base data, so the stream layout is the base class's layout.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(writer As SerializationWriter, context As Object)
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            MyBase.InternalSerializeOwnedData(writer, context)

        End Sub

#End Region

#Region " Méthodes publiques "

        Public Shadows Function Copy() As BilanCvoBordereauAtm Implements ICopyable(Of BilanCvoBordereauAtm).Copy
            ' CopyCore builds the copy, which is then cast to this type.
            Return DirectCast(MyBase.CopyCore(), BilanCvoBordereauAtm)
        End Function

#End Region

#Region " Propriétés publiques "

        Public ReadOnly Property CodeBordereauAtm() As Integer
            Get
                ' Returns the base CodeExterne.
                Return CodeExterne
            End Get
        End Property

#End Region

#Region " Méthodes amies "

        Friend Shadows Sub IntegrerModificationBordereau(bord As BordereauAtm)
            ' Rejects Nothing before the base class merges the changes.
            If bord Is Nothing Then Throw New ArgumentNullException("bord")
            MyBase.IntegrerModificationParent(bord)
        End Sub

#End Region

#Region "Chargement"

        Private Shared Function ReadData(cdBordereauATM As Integer) As DataRow
            Dim dWork = InterServicesDataWorker.NewInstance()
            ' Runs the ATM stored procedure with @CdBordereauATM and returns one DataRow.
            Return dWork.GetDataRow(
                   CommandType.StoredProcedure, _
                   "dbo.sp_get_V_FAC_BILAN_CVO_BordereauATM",
                   New SqlParameter("@CdBordereauATM", cdBordereauATM))
        End Function

        Public Shared Shadows Function Load(cdBordereauAtm As Integer) As BilanCvoBordereauAtm
            ' Returns Nothing for codes of zero or less, and when no row comes back.
            If cdBordereauAtm <= 0 Then Return Nothing
            Dim dr = BilanCvoBordereauAtm.ReadData(cdBordereauAtm)
            If dr Is Nothing Then Return Nothing
            Return New BilanCvoBordereauAtm(dr, 1)

        End Function
#End Region

    End Class
End Namespace
