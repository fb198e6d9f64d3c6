Imports System.IO
Imports System.Reflection
Imports System.Security.Principal
Imports System.Threading
Imports System.Windows.Forms
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References
Imports GallaTor.UI.Core
Imports GallaTor.UI.Specialized
Imports GallaTor.Winforms.Krypton.Controls
Imports Lordaren.Facturation
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.UIWorkers
Imports Lordaren.Facturation.Winforms.Krypton
Imports Lordaren.Facturation.Winforms.Krypton.Forms
Imports Lordaren.InterServices.Objets
Imports Lordaren.Progs.Objets.Security

''' <summary>
''' The invoicing screens and controls of Lordaren.Facturation.Winforms.Krypton (part 007), up to
''' their first call to a server: their designers and resources, and the rules that run without data.
''' </summary>
<Collection("MajIC")>
Public Class FacturationWinformsTests

#Region "Helpers"

    ''' <summary>
    ''' A fresh organisation is made on each call; its short label CAIA is what the tariffs dialog
    ''' puts in its title.
    ''' </summary>
    Private Shared Function Organisme() As Organisme
        Return New Organisme With {.IdOrganisme = "CAIAE", .LibelleCourt = "CAIA"}
    End Function


#End Region

    ''' <summary>
    ''' Every screen builds its controls and images, or stops at its first call to a server (a data
    ''' worker of the invoicing or rights databases); nothing fails before.
    ''' </summary>
    <Fact>
    Public Sub ScreensBuildUntilTheirFirstCallToAServer()
        ' One worker with no editions is shared by every screen that asks for one.
        Dim w As New NoEditionWorker()
        Dim annee As New Annee(2024)
        ' These are factories rather than built screens, so no constructor runs until its factory
        ' is invoked. A few screens are given Nothing as their argument.
        Dim screens As New Dictionary(Of String, Func(Of Control)) From {
            {"InfoImportTiers", Function() New InfoImportTiers()},
            {"MajFacture", Function() New MajFacture(New Facture(), w)},
            {"CdeCoursGeneric", Function() New Forms.Commandes.CdeCoursGeneric(w)},
            {"CommandesActives", Function() New Forms.Commandes.CommandesActives(New CategoriePrestation(), w)},
            {"CommandesMasse", Function() New Forms.Commandes.CommandesMasse()},
            {"CreerLotCde", Function() New Forms.Commandes.CreerLotCde(Organisme(), New CategoriePrestation(), annee, CommandeCollection.NewInstance())},
            {"DetailCommandes", Function() New Forms.Commandes.DetailCommandes(New LotCde(), w)},
            {"ExtractCommandes", Function() New Forms.Commandes.ExtractCommandes(Nothing)},
            {"MajCommande", Function() New Forms.Commandes.MajCommande(New Prestation(), w)},
            {"TiersAdhPrelAuto", Function() New Forms.CompteTiers.TiersAdhPrelAuto(Nothing)},
            {"FactTiers", Function() New Forms.CompteTiers.FactTiers(Nothing)},
            {"ParamTarif", Function() New Forms.Parametres.ParamTarif()},
            {"ParamPrestation", Function() New Forms.Parametres.ParamPrestation()},
            {"ParamOffreService", Function() New Forms.Parametres.ParamOffreService()},
            {"DiversTraitements", Function() New Forms.Maintenance.DiversTraitements()},
            {"FactRecalculStatut", Function() New Forms.Maintenance.FactRecalculStatut()},
            {"EditionMasseCotis", Function() New Forms.Editions.EditionMasseCotis("Editions", 2020, New EditionMasseFactureUIWorker())},
            {"PrintEtatParamListeTarifs", Function() New Forms.Editions.PrintEtatParamListeTarifs(New ParamListeTarifs(Organisme(), Date.Today), "Tarifs", New StringComboItemCollection())},
            {"EncaisBordereaux", Function() New Forms.Compta.EncaisBordereaux(w)},
            {"GestLotsPaiements", Function() New Forms.Compta.GestLotsPaiements(w)},
            {"DetailLotPaiements", Function() New Forms.Compta.DetailLotPaiements(New LotPaiements With {.Annee = annee}, w)},
            {"DetailTitres", Function() New Forms.Compta.DetailTitres(New Bordereau(), True, w)},
            {"ChoixCdeBellemex", Function() New Forms.Compta.ChoixCdeBellemex(Lordaren.Bellemex.Objets.CommandeBellemexCollection.NewInstance())},
            {"MajRestesMuse", Function() New Forms.Compta.MajRestesMuse()},
            {"ValidePaiementQualiac", Function() New Forms.Compta.ValidePaiementQualiac(True)},
            {"ValidePaiementMuse", Function() New Forms.Compta.ValidePaiementMuse(True)},
            {"DetailOldAFacturer", Function() New Forms.Compta.DetailOldAFacturer(AttenteFacturationCollection.NewInstance(), annee)},
            {"DetailLot", Function() New Forms.Compta.DetailLot(FactureCollection.NewInstance(), False, w)},
            {"DetailFactPrint", Function() New Forms.Compta.DetailFactPrint(New DemandeFacturation(), Forms.Compta.TypeFactDoc.DetailTitre, w)},
            {"CreerDemFact", Function() New Forms.Compta.CreerDemFact(FactureCollection.NewInstance(), New RefFacturationDivers("FATYFA", "F", "Facture"), annee, annee, Organisme(), w)},
            {"FactAFacturer", Function() New Forms.Compta.FactAFacturer(w)},
            {"CtlFactureMajDemFact", Function() New Controls.CtlFactureMajDemFact()},
            {"CtlFactureMajBordereau", Function() New Controls.CtlFactureMajBordereau()},
            {"CtlFactureMajBordereauEncaissement", Function() New Controls.CtlFactureMajBordereauEncaissement()},
            {"CtlFactureMajLotPaiements", Function() New Controls.CtlFactureMajLotPaiements()},
            {"CtlFactureMajDetailCotisationVolaille", Function() New Controls.CtlFactureMajDetailCotisationVolaille()},
            {"CtlFindFactTiers", Function() New Controls.CtlFindFactTiers()},
            {"CtlMajLotCde", Function() New Controls.CtlMajLotCde()},
            {"CtlRib", Function() New Controls.CtlRib()},
            {"ComptabiliteSelector", Function() New Controls.ComptabiliteSelector()},
            {"PeriodeSelector", Function() New Controls.PeriodeSelector()}
        }
        ' The current principal becomes a LordarenUser while the screens are built. The Finally
        ' restores the earlier one whether or not building fails.
        Dim previous As IPrincipal = Thread.CurrentPrincipal
        Thread.CurrentPrincipal = New LordarenUser()
        ' The list is declared outside the Try, so it stays in scope for the assertion made after
        ' the principal is restored.
        Dim failures As List(Of String)
        Try
            failures = FailuresBeforeAServer(screens, AddressOf ReachedServer)
        Finally
            Thread.CurrentPrincipal = previous
        End Try
        Assert.Empty(failures)
    End Sub

    ''' <summary>
    ''' The order screen's exceptional discount (MajCommande, 0 to 100 %, two decimals) is read as a
    ''' French number within its bounds; an entry that is no number keeps the value and shows in error.
    ''' </summary>
    <Fact>
    Public Sub OrderExceptionalDiscountIsReadAsAFrenchPercentWithinItsBounds()
        ' The bounds match the discount's range of 0 to 100.
        Using box As New DecimalTextBox() With {.MinimumValue = 0D, .MaximumValue = 100D}
            ' OnValidating is protected, so it is called by reflection to run the same parsing as
            ' when the focus leaves the box.
            Dim validate As MethodInfo = GetType(DecimalTextBox).GetMethod("OnValidating", BindingFlags.Instance Or BindingFlags.NonPublic)

            ' A comma is read as the decimal separator and the value is kept to two decimals, so
            ' 12,346 becomes 12.35.
            box.Text = "12,346"
            validate.Invoke(box, {New System.ComponentModel.CancelEventArgs()})
            Assert.Equal(12.35D, box.Value)

            ' An entry over the maximum is brought down to it, so 150 gives 100.
            box.Text = "150"
            validate.Invoke(box, {New System.ComponentModel.CancelEventArgs()})
            Assert.Equal(100D, box.Value)

            ' This step relies on the 100 left by the previous one: a word is no number, so the
            ' value stays 100 and the box takes its error back colour.
            box.Text = "douze"
            validate.Invoke(box, {New System.ComponentModel.CancelEventArgs()})
            Assert.Equal(100D, box.Value)
            Assert.Equal(box.ErrorContentBackColor, box.BackColor)
        End Using
    End Sub

    ''' <summary>The tariffs list is titled with its organisme and date, and prints the category chosen.</summary>
    <Fact>
    Public Sub TariffsPrintDialogTitlesTheListAndGivesTheChosenCategory()
        Dim categorie As New CategorieArticle()
        ' A single category, keyed "1", carries the CategorieArticle object that the dialog is to
        ' hand back.
        Dim categories As New StringComboItemCollection From {{"1", "Catégorie 1", categorie}}
        Using dialog As New Forms.Editions.PrintEtatParamListeTarifs(New ParamListeTarifs(Organisme(), New Date(2024, 3, 1)), "Tarifs", categories)
            ' The title joins the organisation's short label, the caption given and the date in
            ' the current culture's short format.
            Assert.Equal("CAIA - Tarifs au " & New Date(2024, 3, 1).ToShortDateString(), dialog.LibelleEdition)
            ' GiveComboCurrentModel is a non-public generic method of the base print dialog,
            ' closed over CategorieArticle before it is called. The very same object is expected
            ' back.
            Dim model As MethodInfo = GetType(GallaTor.Winforms.Krypton.Forms.BasePrintEtat).GetMethod("GiveComboCurrentModel", BindingFlags.Instance Or BindingFlags.NonPublic).MakeGenericMethod(GetType(CategorieArticle))
            Assert.Same(categorie, model.Invoke(dialog, Nothing))
        End Using
    End Sub

    ''' <summary>A category that has no service yet offers to create its first one.</summary>
    <Fact>
    Public Sub CategoryWithoutServicesOffersItsFirstService()
        Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic
        ' The screen is built while a registered user is the current user.
        WinformsKryptonTests.AsUser(MenuDeadEndsTests.RegisteredLordarenUser(),
            Sub()
                Using screen As New Forms.Parametres.ParamPrestation()
                    ' With an empty service list set straight into the field, refreshing the
                    ' buttons must enable the one that creates a service.
                    GetType(Forms.Parametres.ParamPrestation).GetField("_Prestations", flags).SetValue(screen, PrestationCollection.NewInstance())
                    GetType(Forms.Parametres.ParamPrestation).GetMethod("MajBoutons_Prestation", flags).Invoke(screen, Nothing)
                    Assert.True(Find(Of Control)(screen, "Btn_NewPrest").Enabled)
                End Using
            End Sub)
    End Sub

    ''' <summary>The titles of a slip can be saved only where the caller lets them be changed.</summary>
    <Fact>
    Public Sub TitlesOfASlipAreSavedOnlyWhereTheyMayChange()
        Dim w As New NoEditionWorker()
        ' Built with False, the slip is for viewing only: the save button is hidden and the grid
        ' is read-only.
        Using consultation As New Forms.Compta.DetailTitres(New Bordereau(), False, w)
            Assert.False(Find(Of Button)(consultation, "Btn_Enregistrer").Visible)
            Assert.True(Find(Of System.Windows.Forms.DataGridView)(consultation, "dGrid_Titres").ReadOnly)
        End Using
        ' Built with True, the slip's grid accepts edits.
        Using saisie As New Forms.Compta.DetailTitres(New Bordereau(), True, w)
            ' Nothing is loaded yet, so there is nothing to save.
            Assert.False(Find(Of Button)(saisie, "Btn_Enregistrer").Enabled)
            Assert.False(Find(Of System.Windows.Forms.DataGridView)(saisie, "dGrid_Titres").ReadOnly)
        End Using
    End Sub

    ''' <summary>The cap on the payments of a new slip is the user's entry and leaves the slip's number as it is.</summary>
    <Fact>
    Public Sub SlipPaymentsCapLeavesTheSlipNumber()
        Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic
        ' The slip's contribution type (none, code 0) is known, so that showing the slip reads no server.
        Dim types = DirectCast(GetType(TypeCotisation).GetProperty("Dictionary", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing), Dictionary(Of Integer, TypeCotisation))
        types.Add(0, New TypeCotisation())
        Try
            Dim bord As New Bordereau With {.NumeroOrdre = 7}
            ' The control sits on a shown form so that its handle exists and binding and
            ' validation run as they do on screen.
            Using form As New Form()
                Dim ctl As New Controls.CtlFactureMajBordereau()
                form.Controls.Add(ctl)
                form.Show()
                ' The binding source is non-public; giving it the slip with order number 7 binds
                ' the control to that slip.
                DirectCast(GetType(Controls.CtlFactureMajBordereau).GetProperty("dBindBordereau", flags).GetValue(ctl), BindingSource).DataSource = bord
                Dim cap = Find(Of LabeledDecimalTextBox)(ctl, "txtNbMaxPaiements")
                ' The cap does not start from the slip number 7.
                Assert.NotEqual("7", cap.Text)
                cap.Text = "25"
                ' OnValidating is protected on Control, so it is reached by reflection from that
                ' type. After 25 is validated, the slip number must still be 7.
                GetType(Control).GetMethod("OnValidating", flags).Invoke(cap, {New System.ComponentModel.CancelEventArgs()})
                Assert.Equal(7S, bord.NumeroOrdre)
            End Using
        Finally
            types.Remove(0)
        End Try
    End Sub

    ''' <summary>The bank details control reports each box left once, the last one too when the focus leaves the control.</summary>
    <Fact>
    Public Sub BankDetailsReportEachBoxLeftOnce()
        Using form As New Form()
            Dim rib As New Controls.CtlRib()
            ' A second box, placed below the control, gives the focus somewhere to go outside it.
            Dim other As New TextBox() With {.Top = 40}
            form.Controls.AddRange({rib, other})
            Dim raised As New List(Of String)
            AddHandler rib.Validating, Sub(s, e) raised.Add("Validating")
            AddHandler rib.Validated, Sub(s, e) raised.Add("Validated")
            form.Show()
            ' Moving between two boxes inside the control raises a single Validating and Validated
            ' pair.
            Find(Of Control)(rib, "Txt_CodeBanque").Select()
            Find(Of Control)(rib, "Txt_CodeGuichet").Select()
            Assert.Equal({"Validating", "Validated"}, raised)
            ' Leaving the control for the outer box raises the second pair, for the last box left,
            ' and no more.
            other.Select()
            Assert.Equal({"Validating", "Validated", "Validating", "Validated"}, raised)
        End Using
    End Sub

    ''' <summary>A billing request is not created without an object, nor a direct-debit one without a due date.</summary>
    <Fact>
    Public Sub BillingRequestNeedsAnObjectAndADirectDebitADueDate()
        ' MessagesShown gathers the messages shown while the dialog runs, so the two refusals are
        ' compared in the order they appear.
        Dim shown = MessagesShown(
            Sub()
                ' The billing type code P makes this a direct-debit request, which is what calls
                ' for a due date.
                Using dialog As New Forms.Compta.CreerDemFact(FactureCollection.NewInstance(), New RefFacturationDivers("FATYFA", "P", "Prélèvement"), New Annee(2024), New Annee(2024), Organisme(), New NoEditionWorker())
                    ' The first click has no object yet. The second has an object but still no due
                    ' date, so each click is refused for a different reason.
                    Raise(Find(Of Button)(dialog, "Btn_Creer"), "OnClick")
                    Find(Of LabeledTextBox)(dialog, "txtLibelleObjet").Text = "Cotisations 2024"
                    Raise(Find(Of Button)(dialog, "Btn_Creer"), "OnClick")
                End Using
            End Sub)
        Assert.Equal({"Création impossible | L'objet de la demande de facturation doit être renseigné.",
                      "Création impossible | Une demande de facturation de type 'Prélèvement automatique' doit avoir une date d'échéance."}, shown)
    End Sub

End Class
