' Represents the CVO balance record tied to a Bordereau. It is built from a Bordereau, loaded by
' code through a stored procedure, or rebuilt from the serialized stream. All fields and
' serialization come from BaseBilanCvoElementAtm; this class only adds typed access, copying and
' loading.
Imports Lordaren.InterServices.Data
Imports GallaTor.Data.SqlServer
Imports Microsoft.Data.SqlClient
Imports GallaTor.Objets.Core
Imports System.Security
Imports GallaTor.FastSerializer
Imports System.Runtime.Serialization
Namespace Objets
    <Serializable()>
    Public NotInheritable Class BilanCvoBordereau
        Inherits BaseBilanCvoElementAtm
        Implements ICopyable(Of BilanCvoBordereau)

#Region " Constructeurs "

        'Constructeur fondamental, toujours appelé par défaut
        Public Sub New(bord As Bordereau)
            ' The Bordereau goes straight to the base class, which keeps it as Element.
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
        ''' Writes no fields of its own, so the stream layout is the base class's layout.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(writer As SerializationWriter, context As Object)
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            MyBase.InternalSerializeOwnedData(writer, context)

        End Sub

#End Region

#Region " Méthodes publiques "

        Public Shadows Function Copy() As BilanCvoBordereau Implements ICopyable(Of BilanCvoBordereau).Copy
            ' CopyCore builds the copy; the cast only narrows it to this type.
            Return DirectCast(MyBase.CopyCore(), BilanCvoBordereau)
        End Function

#End Region

#Region " Propriétés publiques "

        Public ReadOnly Property CodeBordereau() As Integer
            Get
                ' Exposes the base CodeExterne under a bordereau-specific name.
                Return CodeExterne
            End Get
        End Property

        Public ReadOnly Property Bordereau() As Bordereau
            Get
                ' Casts the base Element back to Bordereau.
                Return CType(MyBase.Element, Bordereau)
            End Get
        End Property

#End Region

#Region " Méthodes amies "

        Friend Shadows Sub IntegerModificationBordereau(bord As Bordereau)
            ' Rejects Nothing before handing the bordereau to the base merge logic.
            If bord Is Nothing Then Throw New ArgumentNullException("bord")
            MyBase.IntegrerModificationParent(bord)
        End Sub

#End Region

#Region "Chargement des informations"

        Private Shared Function ReadData(cdBordereau As Integer) As DataRow
            Dim dWork = InterServicesDataWorker.NewInstance()
            ' Runs the stored procedure with the code as @CdBordereau and returns a single
            ' DataRow.
            Return dWork.GetDataRow(
                   CommandType.StoredProcedure, _
                   "dbo.sp_get_V_FAC_BILAN_CVO_Bordereau",
                   New SqlParameter("@CdBordereau", cdBordereau))
        End Function


        Public Shared Shadows Function Load(cdBordereau As Integer) As BilanCvoBordereau
            ' Zero or negative codes, and codes that return no row, give Nothing rather than an
            ' exception.
            If cdBordereau <= 0 Then Return Nothing
            Dim dr = BilanCvoBordereau.ReadData(cdBordereau)
            If dr Is Nothing Then Return Nothing
            Return New BilanCvoBordereau(dr, 1)

        End Function

#End Region

    End Class
End Namespace
