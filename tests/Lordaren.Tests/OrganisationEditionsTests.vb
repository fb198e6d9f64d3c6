Imports Lordaren.Facturation.Editions
Imports Lordaren.Facturation.Editions.Publipostages
Imports DalteRio = Lordaren.Facturation.Editions.Publipostages.DalteRio
Imports GaldeNia = Lordaren.Facturation.Editions.Publipostages.GaldeNia
Imports FenbeLor = Lordaren.Facturation.Editions.Publipostages.FenbeLor
Imports GdsQuarelia = Lordaren.Facturation.Editions.Publipostages.GdsQuarelia
Imports Quarelia = Lordaren.Facturation.Editions.Publipostages.Quarelia
Imports QuareliaVolaille = Lordaren.Facturation.Editions.Publipostages.QuareliaVolaille

' The editions catalogues find the mail-merges of the organisations' assemblies (010 GaldeNia,
' 013 FenbeLor, 014 Quarelia, its animal health group and its poultry dues, 019 DalteRio) and give, for a document number, the mail-merge that prints it and what its group
' says: title, kind of document and organisation.
Public Class OrganisationEditionsTests

    Shared Sub New()
        ' The catalogues search the loaded assemblies that reference the facturation one.
        Dim charges As Type() = {GetType(DalteRio.LettreRenvoiCheque), GetType(GaldeNia.LettreRenvoiChequeGaldeNia),
                                 GetType(Lordaren.Elevage.Editions.Publipostages.GaldeNia.ListeTaureauxAdn),
                                 GetType(FenbeLor.AdhesionPrelevementAutoFenbeLor), GetType(Quarelia.LettreRenvoiChequeQuarelia)}
    End Sub

    <Theory>
    <InlineData(9103, GetType(DalteRio.LettreRenvoiCheque), "EDE67", TypeDocEdit.RenvoiCheque, "EDE - Courrier Renvoi Chèque")>
    <InlineData(69105, GetType(GaldeNia.AdhesionPrelevementAutoGaldeNia), "CAIAE", TypeDocEdit.GestionPrelAuto, "GaldeNia - Adhesion Prélèvement Automatique")>
    <InlineData(49105, GetType(FenbeLor.AdhesionPrelevementAutoFenbeLor), "CARAE", TypeDocEdit.GestionPrelAuto, "Ch. Reg. Als. - Adhesion Prélèvement Automatique")>
    <InlineData(29103, GetType(Quarelia.LettreRenvoiChequeQuarelia), "CRAEL", TypeDocEdit.RenvoiCheque, "Ch. Reg. - Courrier Renvoi Chèque")>
    <InlineData(59101, GetType(GdsQuarelia.LettreRenvoiChequeGdsQuarelia), "GDSAL", TypeDocEdit.RenvoiCheque, "GDS Quarelia - Courrier Renvoi Chèque")>
    <InlineData(20101, GetType(Quarelia.CotisationBovineQuarelia), "CRAEL", TypeDocEdit.AppelCotisationBovin, "Bovins - Appel Cotisation Annuelle")>
    <InlineData(30101, GetType(QuareliaVolaille.CotisationAtmVolailleChair), "ALSVO", TypeDocEdit.AppelCotisationVolaille, "Volailles - Cotisation ATM Chair")>
    Public Sub FacturationCatalogueGivesTheOrganisationsMailMergeForItsNumber(numero As Integer, publipostage As Type, organisme As String, type As TypeDocEdit, titre As String)
        Dim modele As FacturationModeleEdition = FacturationEditionsCatalogue.NewInstance().GetEdition(numero)

        Assert.NotNull(modele)
        Assert.Equal(publipostage, modele.ClassType)
        Assert.Equal(organisme, modele.CodeOrganisme)
        Assert.Equal(type, modele.TypeDocument)
        Assert.Equal(titre, modele.Titre)
    End Sub

    ' GaldeNia's DNA bull list is printed from 2016 and can be added herd by herd or found in bulk.
    <Fact>
    Public Sub ElevageCatalogueGivesGaldeNiasBullListForItsNumber()
        Dim modele = Lordaren.Elevage.Editions.ElevageEditionsCatalogue.NewInstance().GetEdition(50201)

        Assert.Equal(GetType(Lordaren.Elevage.Editions.Publipostages.GaldeNia.ListeTaureauxAdn), modele.ClassType)
        Assert.Equal("CAIAE", modele.CodeOrganisme)
        Assert.True(modele.CanEditMasse)
        Assert.True(modele.CanEditPonctuelle)
    End Sub

    ' GaldeNia's milk recording is billed by two-month periods ("B1" January-February to "B6"
    ' November-December), the older extractions by month; "B0" (off period) has no bounds.
    <Theory>
    <InlineData("B5", 9, 1, 10, 31)>
    <InlineData("03", 3, 1, 3, 31)>
    Public Sub BillingPeriodGivesItsFirstAndLastDay(periode As String, moisDebut As Integer, jourDebut As Integer, moisFin As Integer, jourFin As Integer)
        Dim an As New GallaTor.Objets.References.Annee(2016)

        Assert.Equal(New Date(2016, moisDebut, jourDebut), an.DonnePremierJourPeriode(periode))
        Assert.Equal(New Date(2016, moisFin, jourFin), an.DonneDernierJourPeriode(periode))
        Assert.Throws(Of ArgumentOutOfRangeException)(Function() an.DonnePremierJourPeriode("B0"))
    End Sub

End Class
