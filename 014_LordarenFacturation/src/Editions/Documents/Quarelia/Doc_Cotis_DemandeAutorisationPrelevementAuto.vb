Imports GallaTor.Office.Interop
Imports GallaTor.Objets.Editions

Imports Lordaren.Facturation.Objets
Imports Lordaren.Core.Editions

Namespace Editions.Documents.Quarelia
    ''' <summary>
    ''' Bank authorisation form sent with a contribution call beside the direct-debit enrolment
    ''' form, filled from the invoice's herd. Cancelled for a tiers that is not a herd or an invoice
    ''' already paid by direct debit (type "P").
    ''' </summary>
    Friend NotInheritable Class Doc_Cotis_DemandeAutorisationPrelevementAuto
        Inherits LordarenWordDocument(Of Cotisation)

        Public Sub New(nombreExemplaires As Integer)
            MyBase.New(nombreExemplaires)
        End Sub

        Public Overrides ReadOnly Property Description As String
            Get
                Return "Demande et autorisation de prélèvement automatique (CRA Elevage) pour la banque"
            End Get
        End Property

        Protected Overrides Sub OnLoadingDocuments(ByVal e As LoadingDocumentsInteropEventArgs)
            MyBase.OnLoadingDocuments(e)
            If e Is Nothing Then Throw New ArgumentNullException("e")
            e.ModeleFileName = String.Concat(ModeleDirectory, "\Facturation\DALROLOR - Demande et autorisation de prélèvement automatique.doc")
        End Sub

        Protected Overrides Sub OnDocumentBeginWriteData(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            MyBase.OnDocumentBeginWriteData(e)
            Dim tiersDoc = e.DataEntity.Facture.Tiers
            If tiersDoc.NumeroTiers.TypeTiers <> InterServices.Objets.TypeTiersEnum.Cheptel OrElse e.DataEntity.TypeFacture = "P" Then
                e.Cancel = True
            Else
                e.Document.FormFieldSetValue("NumDetenteur", "FR " & tiersDoc.NumeroTiers.NumeroDetenteur)
                e.Document.FormFieldSetValue("Cheptel3", tiersDoc.FormattedNumeroTiers)
            End If
            e.Handled = True
        End Sub

    End Class
End Namespace
