Imports GallaTor.Objets.References
Imports Lordaren.Facturation.Editions
Imports Lordaren.Facturation.Editions.Publipostages
Imports GallaTor.Objets.Editions
Imports FenbeLor = Lordaren.Facturation.Editions.Publipostages.FenbeLor
Imports Quarelia = Lordaren.Facturation.Editions.Publipostages.Quarelia

' The dues calls of FenbeLor (013) that the facturation catalogue lists for a year, and which
' template a document of Quarelia (014) prints for its template number.
Public Class FenbeLorQuareliaTests

    Shared Sub New()
        ' The catalogue searches the loaded assemblies that reference the facturation one.
        Dim charges As Type() = {GetType(FenbeLor.AdhesionPrelevementAutoFenbeLor), GetType(Quarelia.LettreRenvoiChequeQuarelia)}
    End Sub

    ' FenbeLor's bovine dues call runs from 2013 to 2015, its special sending (40108) in 2014 only.
    <Fact>
    Public Sub CatalogueListsFenbeLorsDuesCallsOfTheYear()
        Dim catalogue = FacturationEditionsCatalogue.NewInstance()
        Dim codes2014 = catalogue.GetEditions(New Annee(2014), "CARAE").Select(Function(m) m.CodeModele).ToList()
        Dim codes2015 = catalogue.GetEditions(New Annee(2015), "CARAE").Select(Function(m) m.CodeModele).ToList()

        Assert.Contains(40101, codes2014)
        Assert.Contains(40108, codes2014)
        Assert.Contains(40101, codes2015)
        Assert.DoesNotContain(40108, codes2015)
    End Sub

    ' The sheep/goat dues calls have documents up to a last year (FenbeLor 2015, Quarelia 2012), so
    ' no later year offers them.
    <Theory>
    <InlineData(41103, "CARAE", 2015)>
    <InlineData(21103, "CRAEL", 2012)>
    Public Sub CatalogueOffersSheepGoatCallOnlyUpToItsLastYear(numero As Integer, organisme As String, derniereAnnee As Integer)
        Dim catalogue = FacturationEditionsCatalogue.NewInstance()

        Assert.Contains(numero, catalogue.GetEditions(New Annee(derniereAnnee), organisme).Select(Function(m) m.CodeModele))
        Assert.DoesNotContain(numero, catalogue.GetEditions(New Annee(derniereAnnee + 1), organisme).Select(Function(m) m.CodeModele))
    End Sub

    ' Quarelia's 2009 bovine dues print one recap per template: the regular call gives Doc01 to
    ' Doc04 (67 with and without the N98 refund, 68, 68 CVO only), the flat-rate call Modele5
    ' (67 CVO only) and Modele4; a recap built without a number prints nothing.
    <Theory>
    <InlineData("Doc01", "67 - Récapitulatif - Appel Cotisation Bovine - Année 2009 (Avec remise N98)")>
    <InlineData("Doc02", "67 - Récapitulatif - Appel Cotisation Bovine - Année 2009 (Sans remise N98)")>
    <InlineData("Doc04", "68 - Récapitulatif - Appel Cotisation Bovine - Année 2009 (C.V.O Seule)")>
    <InlineData("Modele5", "67 - Récapitulatif - Appel Cotisation Bovine - Année 2009 (C.V.O Seule)")>
    <InlineData("Invalide", "!! ERROR !!")>
    Public Sub QuareliaRecapOf2009FollowsItsTemplateNumber(numero As String, description As String)
        Dim modele = DirectCast([Enum].Parse(GetType(NumeroModeleDocument), numero), NumeroModeleDocument)
        Dim recap As New Lordaren.Facturation.Editions.Documents.Quarelia.Doc_Recap_Cotis_Bovine_Quarelia(1, New Annee(2009), modele)

        Assert.Equal(description, recap.Description)
    End Sub

End Class
