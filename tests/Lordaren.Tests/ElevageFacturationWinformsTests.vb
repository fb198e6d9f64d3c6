Imports System.Security.Principal
Imports System.Threading
Imports System.Windows.Forms
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports Lordaren.Elevage.Objets.Statistiques
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.UIWorkers
Imports Lordaren.Progs.Objets.Security
Imports EF = Lordaren.Elevage.Winforms.Krypton.Forms
Imports FF = Lordaren.Facturation.Winforms.Krypton

''' <summary>
''' The contribution (cotisation) screens and the livestock statistics and IPG screens of part 005,
''' up to their first call to a server: their designers and resources, and the rules that run without data.
''' </summary>
<Collection("MajIC")>
Public Class ElevageFacturationWinformsTests

    ''' <summary>True when the failure comes from a data worker of the databases, created without execution context.</summary>
    Private Shared Function ReachedAServer(ex As Exception) As Boolean
        Return ex.ToString().Contains("DataWorker.NewInstance")
    End Function

    ''' <summary>Runs the screen's Load handlers; a server they reach stops them there.</summary>
    Private Shared Sub Load(form As Form)
        Try
            Raise(form, "OnLoad")
        Catch ex As Reflection.TargetInvocationException When ReachedAServer(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs <paramref name="action"/> as a registered user of the application, with no execution
    ''' context: every data worker then stops at its creation, the first call to a server.
    ''' </summary>
    Private Shared Sub AsRegisteredUser(action As Action)
        Dim previous As IPrincipal = Thread.CurrentPrincipal
        Dim contexte = Lordaren.Core.Data.LordarenSqlServerWorker.Contexte
        Thread.CurrentPrincipal = RegisteredLordarenUser()
        Lordaren.Core.Data.LordarenSqlServerWorker.Contexte = Nothing
        Try
            action()
        Finally
            Lordaren.Core.Data.LordarenSqlServerWorker.Contexte = contexte
            Thread.CurrentPrincipal = previous
        End Try
    End Sub

    ''' <summary>A user of the application whose registration (rights, organismes) is already read: the screens need no rights database.</summary>
    Private Shared Function RegisteredLordarenUser() As LordarenUser
        Dim user As New LordarenUser()
        Dim flags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic
        Dim registered As New RegisteredUser()
        registered.AllowedOrganismes.Add(New Lordaren.InterServices.Objets.Organisme With {.IdOrganisme = "EDE67", .LibelleCourt = "EDE 67"})
        GetType(LordarenUser).GetField("_UserInfo", flags).SetValue(user, registered)
        GetType(LordarenUser).GetField("_Loaded_UserInfo", flags).SetValue(user, True)
        Return user
    End Function

    <Fact>
    Public Sub ScreensBuildUntilTheirFirstCallToAServer()
        Dim w As New NoEditionWorker()
        Dim screens As New Dictionary(Of String, Func(Of Control)) From {
            {"ExportEco68", Function() New EF.Ipg.ExportEco68()},
            {"VerifCheptelsBellemex", Function() New EF.Ipg.VerifCheptelsBellemex()},
            {"DetailEffectifCategorie", Function() New EF.Statistiques.DetailEffectifCategorie(New Effectif() With {.NumeroCheptel = New Lordaren.InterServices.Objets.IdentifiantTiers("67000001")})},
            {"VisuStatsHorsDelai", Function() New EF.Statistiques.VisuStatsHorsDelai()},
            {"ImportDonneesCopvial", Function() New EF.Statistiques.ImportDonneesCopvial()},
            {"ImportationCalculUbe", Function() New EF.Statistiques.ImportationCalculUbe()},
            {"ExtractEffectifParCategorie", Function() New EF.Statistiques.ExtractEffectifParCategorie()},
            {"DetailImpayeTiers", Function() New FF.Forms.CompteTiers.DetailImpayeTiers(New SuiviImpaye(New Facture()), New FF.Forms.CompteTiers.ElevageMajFormLoader(w), FF.Forms.CompteTiers.ModeSuiviImpayeTiers.ControleLaitier)},
            {"GestionTypeCotis", Function() New FF.Forms.GestionCotisation.GestionTypeCotis()},
            {"CotisationBilan", Function() New FF.Forms.GestionCotisation.CotisationBilan(w)},
            {"VerifCotisationEffBovin", Function() New FF.Forms.GestionCotisation.VerifCotisationEffBovin(w)},
            {"CotisationBilanPeriode", Function() New FF.Forms.GestionCotisation.CotisationBilanPeriode(w)},
            {"MajTypeCotisation", Function() New FF.Forms.GestionCotisation.MajTypeCotisation(New TypeCotisation(), ModeMajObjet.Ajout)},
            {"MajCotisation", Function() New FF.Forms.GestionCotisation.MajCotisation(New Cotisation(New TypeCotisation() With {.Campagne = New Annee(2024)}), w)},
            {"GestBordereaux", Function() New FF.Forms.GestionCotisation.GestBordereaux(w)},
            {"CotisationPrintListe", Function() New FF.Forms.GestionCotisation.CotisationPrintListe(True)},
            {"ValideArticlesFacultatifs", Function() New FF.Forms.GestionCotisation.ValideArticlesFacultatifs()},
            {"ExtractCotisation", Function() New FF.Forms.GestionCotisation.ExtractCotisation(w)},
            {"ValidePaiementBordereau", Function() New FF.Forms.GestionCotisation.ValidePaiementBordereau()},
            {"RetraitCvoCotisation", Function() New FF.Forms.GestionCotisation.RetraitCvoCotisation()},
            {"FactListeCompta", Function() New FF.Forms.GestionCotisation.FactListeCompta()},
            {"DetailBodereauTransDetteAtm", Function() New FF.Forms.Compta.DetailBodereauTransDetteAtm(New BordereauTransDetteAtm())},
            {"GestBordereauTransDetteAtm", Function() New FF.Forms.Compta.GestBordereauTransDetteAtm(w)},
            {"GestBordereauAtm", Function() New FF.Forms.Compta.GestBordereauAtm(w)},
            {"DetailBodereauAtm", Function() New FF.Forms.Compta.DetailBodereauAtm(New BordereauAtm() With {.AnneeComptable = New Annee(2024)}, FF.Forms.Compta.ModeConstitutionBordAtm.Factures)},
            {"CtlMajBordereauTransDetteAtm", Function() New FF.Controls.CtlMajBordereauTransDetteAtm()},
            {"CtlMajBordereauAtm", Function() New FF.Controls.CtlMajBordereauAtm()}
        }
        Dim failures As List(Of String) = Nothing
        AsRegisteredUser(Sub() failures = FailuresBeforeAServer(screens, AddressOf ReachedAServer))
        Assert.Empty(failures)
    End Sub

    ''' <summary>The IPG payments export starts by default on 1 January five years back.</summary>
    <Fact>
    Public Sub Eco68ExportStartsFiveYearsBackOnFirstJanuary()
        AsRegisteredUser(
            Sub()
                Using frm As New EF.Ipg.ExportEco68()
                    Load(frm)
                    Assert.Equal(New Date(Date.Now.Year - 5, 1, 1), Find(Of GallaTor.Winforms.Krypton.Controls.LabeledDateSelector)(frm, "txtDtExtractFrom").Value)
                End Using
            End Sub)
    End Sub

    ''' <summary>The UBE import of GEREMIE works on the Quarelia zone (both Alsace departments) and on past years only.</summary>
    <Fact>
    Public Sub UbeImportOffersTheQuareliaZoneAndPastYears()
        AsRegisteredUser(
            Sub()
                Using frm As New EF.Statistiques.ImportationCalculUbe()
                    Load(frm)
                    Assert.Equal(Departement.Quarelia, Find(Of Lordaren.Winforms.Krypton.Controls.DepartementSelector)(frm, "ctlDepartement").Departement)
                    Assert.True(Find(Of GallaTor.Winforms.Krypton.Controls.AnneeSelector)(frm, "ctlAnnee").Annee.AnneeNumber < Date.Now.Year)
                End Using
            End Sub)
    End Sub

    ''' <summary>Late movements are searched over rolling years starting each quarter from April 2012, the last complete one by default.</summary>
    <Fact>
    Public Sub LateMovementsAreSearchedOverTheLastCompleteRollingYear()
        AsRegisteredUser(
            Sub()
                Using frm As New EF.Statistiques.VisuStatsHorsDelai()
                    Load(frm)
                    Dim periodes = Find(Of GallaTor.Winforms.Krypton.Controls.LabeledComboBox)(frm, "cmbPeriode")
                    Dim periode = DirectCast(periodes.SelectedModel, Tuple(Of Date, Date))
                    Assert.Equal(periode.Item1.AddYears(1).AddDays(-1), periode.Item2)
                    Assert.True(periode.Item2 <= Date.Now AndAlso periode.Item1.AddMonths(3).AddYears(1).AddDays(-1) > Date.Now)
                    Assert.Equal(New Date(2012, 4, 1), periode.Item1.AddMonths(-3 * (periodes.Count - 1)))
                End Using
            End Sub)
    End Sub

    ''' <summary>An A.T.M repayment slip is made up of collection slips or of invoices (titles), as its mode says.</summary>
    <Theory>
    <InlineData(FF.Forms.Compta.ModeConstitutionBordAtm.Bordereaux, "Liste des bordereaux à reverser")>
    <InlineData(FF.Forms.Compta.ModeConstitutionBordAtm.Factures, "Liste des factures (titres) à reverser")>
    Public Sub AtmSlipIsMadeOfSlipsOrInvoicesAsItsModeSays(mode As FF.Forms.Compta.ModeConstitutionBordAtm, elements As String)
        AsRegisteredUser(
            Sub()
                Using frm As New FF.Forms.Compta.DetailBodereauAtm(New BordereauAtm() With {.AnneeComptable = New Annee(2024)}, mode)
                    Assert.Equal(elements, Find(Of Control)(frm, "lblElementDispo").Text)
                End Using
            End Sub)
    End Sub

End Class
