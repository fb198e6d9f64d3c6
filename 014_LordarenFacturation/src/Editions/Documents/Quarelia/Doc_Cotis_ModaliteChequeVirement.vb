Imports GallaTor.Office.Interop
Imports GallaTor.Objets.Editions

Imports Lordaren.Facturation.Objets
Imports Lordaren.Core.Editions

Namespace Editions.Documents.Quarelia
    ''' <summary>
    ''' Cheque or transfer payment terms notice sent with the 2010 contribution call, beside the
    ''' direct-debit terms notice. Cancelled for an invoice that is not a herd's or is already paid
    ''' by direct debit (type "P").
    ''' </summary>
    Friend NotInheritable Class Doc_Cotis_ModaliteChequeVirement
        Inherits LordarenWordDocument(Of Cotisation)

        Public Sub New(nombreExemplaires As Integer)
            MyBase.New(nombreExemplaires)
        End Sub

        Public Overrides ReadOnly Property Description As String
            Get
                Return "Modalités de paiement - Chèque ou virement"
            End Get
        End Property

        Protected Overrides Sub OnLoadingDocuments(ByVal e As LoadingDocumentsInteropEventArgs)
            MyBase.OnLoadingDocuments(e)
            If e Is Nothing Then Throw New ArgumentNullException("e")
            e.ModeleFileName = String.Concat(ModeleDirectory, "\Cotisation\2010\COTIS_DALROLOR_Modalités Chèque Virement - Cotisation 2010.doc")
        End Sub

        Protected Overrides Sub OnDocumentBeginWriteData(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            MyBase.OnDocumentBeginWriteData(e)
            Dim fact = e.DataEntity.Facture
            If fact.Tiers.NumeroTiers.TypeTiers <> InterServices.Objets.TypeTiersEnum.Cheptel OrElse e.DataEntity.TypeFacture = "P" Then
                e.Cancel = True
            Else
                ' The template shows the payment deadline in two places.
                e.Document.FormFieldSetValue("DtLimite1", fact.DateLimitePaiement.ToShortDateString)
                e.Document.FormFieldSetValue("DtLimite2", fact.DateLimitePaiement.ToShortDateString)
            End If
            e.Handled = True
        End Sub

    End Class
End Namespace
