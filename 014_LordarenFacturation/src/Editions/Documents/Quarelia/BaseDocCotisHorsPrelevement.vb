Imports GallaTor.Office.Interop
Imports GallaTor.Objets.Editions

Imports Lordaren.Facturation.Objets
Imports Lordaren.Core.Editions

Namespace Editions.Documents.Quarelia
    ''' <summary>
    ''' A document sent with the 2009 to 2011 contribution calls, printed from one template for the
    ''' contributions it concerns and cancelled for the others: by default the herds not yet paying
    ''' by direct debit (a tiers that is not a herd, or an invoice already of type "P", is left out).
    ''' The derived document fills its template.
    ''' </summary>
    Friend MustInherit Class BaseDocCotisHorsPrelevement
        Inherits LordarenWordDocument(Of Cotisation)

        Private ReadOnly _Description As String
        Private ReadOnly _Modele As String

        ''' <param name="modele">Template file, below the templates' directory.</param>
        Protected Sub New(ByVal nombreExemplaires As Integer, ByVal description As String, ByVal modele As String)
            MyBase.New(nombreExemplaires)
            _Description = description
            _Modele = modele
        End Sub

        Public Overrides ReadOnly Property Description As String
            Get
                Return _Description
            End Get
        End Property

        Protected Overrides Sub OnLoadingDocuments(ByVal e As LoadingDocumentsInteropEventArgs)
            MyBase.OnLoadingDocuments(e)
            If e Is Nothing Then Throw New ArgumentNullException("e")
            e.ModeleFileName = String.Concat(ModeleDirectory, _Modele)
        End Sub

        Protected Overrides Sub OnDocumentBeginWriteData(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            MyBase.OnDocumentBeginWriteData(e)
            If EstConcernee(e.DataEntity) Then Write(e) Else e.Cancel = True
            e.Handled = True
        End Sub

        ''' <summary>Whether the document is printed for <paramref name="cotis"/>.</summary>
        Protected Overridable Function EstConcernee(ByVal cotis As Cotisation) As Boolean
            Return cotis.Facture.Tiers.NumeroTiers.TypeTiers = InterServices.Objets.TypeTiersEnum.Cheptel AndAlso cotis.TypeFacture <> "P"
        End Function

        ''' <summary>Fills the template for a herd's contribution.</summary>
        Protected MustOverride Sub Write(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))

    End Class
End Namespace
