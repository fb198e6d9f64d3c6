' Wraps the CVO accounting figures of one invoice sent to the ATM. It builds on
' BaseBilanCvoElementAtm. An instance is built either from a Facture in memory or from one
' database row. Load validates the code, ReadData calls the stored procedure, and the private row
' constructor turns the row into the object. The Facture property casts the base Element back to
' an invoice. Serialization, copying and refreshing after an invoice change all go through base
' members.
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
    ''' Informations comptables d'une facture transmises à l'ATM.
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public NotInheritable Class BilanCvoFacture
        Inherits BaseBilanCvoElementAtm
        Implements ICopyable(Of BilanCvoFacture)

#Region " Objets passifs "

        ''' <summary>
        ''' Builds the summary from an invoice already in memory.
        ''' </summary>
        Public Sub New(ByVal fact As Facture)
            MyBase.New(fact)
        End Sub

        ''' <summary>
        ''' Row-based construction is private, so Load's checks cannot be skipped.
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
        ''' No extra fields are declared, so the base serializes everything.
        ''' </summary>
        <SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' This deserialization constructor must stay paired with GetObjectData.
        ''' </summary>
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

#End Region

        ''' <summary>
        ''' A null writer fails here before the base writes anything.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)
            If (writer Is Nothing) Then Throw New ArgumentNullException("writer")
            MyBase.InternalSerializeOwnedData(writer, context)
        End Sub

#End Region

#Region " Réplicabilité de l'objet "

        ''' <summary>
        ''' The cast throws InvalidCastException if CopyCore returns any type other than
        ''' BilanCvoFacture.
        ''' </summary>
        Public Overloads Function Copy() As BilanCvoFacture Implements ICopyable(Of BilanCvoFacture).Copy
            Return DirectCast(CopyCore(), BilanCvoFacture)
        End Function

#End Region

        ''' <summary>
        ''' Code de la facture.
        ''' </summary>
        ''' <value><see cref="System.Int32"/></value>
        ''' <remarks></remarks>
        Public ReadOnly Property CodeFacture() As Integer
            Get
                ' The invoice code is the base's CodeExterne.
                Return CodeExterne
            End Get
        End Property

        ''' <summary>
        ''' Facture.
        ''' </summary>
        ''' <value>Objet <see cref="Facture"/></value>
        ''' <remarks></remarks>
        Public ReadOnly Property Facture() As Facture
            Get
                ' DirectCast returns Nothing when Element is Nothing. It throws if Element holds
                ' something other than a Facture.
                Return DirectCast(Element, Facture)
            End Get
        End Property

        ''' <summary>
        ''' Mise à jour des informations de la instance.
        ''' </summary>
        ''' <param name="fact">Facture.</param>
        ''' <remarks></remarks>
        Friend Overloads Sub IntegerModificationFacture(ByVal fact As Facture)
            ' A null invoice throws at once. Otherwise the base refreshes its values from the
            ' invoice.
            If (fact Is Nothing) Then Throw New ArgumentNullException("fact")

            IntegrerModificationParent(fact)
        End Sub

        Private Shared Function ReadData( _
            ByVal cdFacture As Integer _
            ) As DataRow
            ' Asks the stored procedure for a single row keyed by the invoice code.
            Return InterServicesDataWorker.NewInstance.GetDataRow( _
                    CommandType.StoredProcedure, _
                    "dbo.sp_get_V_FAC_BILAN_CVO_Facture", _
                    New SqlParameter("@CdFacture", cdFacture))
        End Function

        ''' <summary>
        ''' Retourne la facture correspondant à l'identifiant spécifié.
        ''' </summary>
        ''' <param name="cdFacture">Identifiant de la facture à rechercher.</param>
        ''' <returns>Objet <see cref="BilanCvoFacture"/>.</returns>
        ''' <remarks></remarks>
        Public Shared Function Load(ByVal cdFacture As Integer) As BilanCvoFacture
            ' Codes of zero or below return Nothing without a query. For example, Load(0) returns
            ' Nothing.
            If cdFacture <= 0 Then Return Nothing

            Dim dRow As DataRow = ReadData(cdFacture)
            ' An unknown invoice code also returns Nothing rather than throwing.
            If dRow Is Nothing Then Return Nothing

            Return New BilanCvoFacture(dRow, 1)
        End Function

    End Class

End Namespace
