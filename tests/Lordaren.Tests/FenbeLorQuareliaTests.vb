Imports GallaTor.Objets.References
Imports Lordaren.Facturation.Editions
Imports Lordaren.Facturation.Editions.Publipostages
Imports GallaTor.Objets.Editions
Imports FenbeLor = Lordaren.Facturation.Editions.Publipostages.FenbeLor
Imports GdsQuarelia = Lordaren.Facturation.Editions.Publipostages.GdsQuarelia
Imports Quarelia = Lordaren.Facturation.Editions.Publipostages.Quarelia
Imports QuareliaVolaille = Lordaren.Facturation.Editions.Publipostages.QuareliaVolaille

' The mail-merges of FenbeLor (013) and of Quarelia, its animal health group and its poultry dues
' (014), as the facturation catalogue gives them for a document number; and which template a
' document of these organisations prints for its template number.
Public Class FenbeLorQuareliaTests

    Shared Sub New()
        ' The catalogue searches the loaded assemblies that reference the facturation one.
        Dim charges As Type() = {GetType(FenbeLor.AdhesionPrelevementAutoFenbeLor), GetType(Quarelia.LettreRenvoiChequeQuarelia)}
    End Sub

    <Theory>
    <InlineData(49105, GetType(FenbeLor.AdhesionPrelevementAutoFenbeLor), "CARAE", TypeDocEdit.GestionPrelAuto, "Ch. Reg. Als. - Adhesion Prélèvement Automatique")>
    <InlineData(29103, GetType(Quarelia.LettreRenvoiChequeQuarelia), "CRAEL", TypeDocEdit.RenvoiCheque, "Ch. Reg. - Courrier Renvoi Chèque")>
    <InlineData(59101, GetType(GdsQuarelia.LettreRenvoiChequeGdsQuarelia), "GDSAL", TypeDocEdit.RenvoiCheque, "GDS Quarelia - Courrier Renvoi Chèque")>
    <InlineData(20101, GetType(Quarelia.CotisationBovineQuarelia), "CRAEL", TypeDocEdit.AppelCotisationBovin, "Bovins - Appel Cotisation Annuelle")>
    <InlineData(30101, GetType(QuareliaVolaille.CotisationAtmVolailleChair), "ALSVO", TypeDocEdit.AppelCotisationVolaille, "Volailles - Cotisation ATM Chair")>
    Public Sub CatalogueGivesTheOrganisationsMailMergeForItsNumber(numero As Integer, publipostage As Type, organisme As String, type As TypeDocEdit, titre As String)
        Dim modele As FacturationModeleEdition = FacturationEditionsCatalogue.NewInstance().GetEdition(numero)

        Assert.NotNull(modele)
        Assert.Equal(publipostage, modele.ClassType)
        Assert.Equal(organisme, modele.CodeOrganisme)
        Assert.Equal(type, modele.TypeDocument)
        Assert.Equal(titre, modele.Titre)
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
