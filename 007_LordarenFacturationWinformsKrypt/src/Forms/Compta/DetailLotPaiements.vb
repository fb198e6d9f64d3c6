' Shows a payment batch (LotPaiements) beside the invoices that could join it, with a campaign
' year and a service category to filter the pending list. Adding an invoice attaches it to the
' batch with the next order number and saves it, then moves it from the pending grid to the batch
' grid. Removing detaches and saves it, then offers it back to the pending list. Up and Down
' reorder the batch, renumber it and save it. Two suspend flags keep the year, category and list
' loading, and the batch sorting, inactive until FormLoaded has run.
Imports System.ComponentModel
Imports GallaTor.Data
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports GallaTor.UI.Core
Imports GallaTor.UI.Specialized
Imports GallaTor.Winforms.Core
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Objets.ModeleCommande
Imports Lordaren.Facturation.UIWorkers

Namespace Forms.Compta

    Public NotInheritable Class DetailLotPaiements
        Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

        ''' <summary>
        ''' Pending invoices for the chosen year and category, or Nothing when either is missing.
        ''' Every rebuild is sorted by NumeroTiers and gets DeleteOnListRemove set to False, just as
        ''' the loaded instance does.
        ''' </summary>
        Private _FacturesRattachables As FactureCollection
        Private ReadOnly _Lot As LotPaiements
        ''' <summary>
        ''' While True, LoadCategoriePrestation, LoadBons and LoadFacturesRattachables return at
        ''' once. It starts True so that events raised while the constructor fills the controls load
        ''' nothing before FormLoaded.
        ''' </summary>
        Private _BSuspendDataLoading As Boolean
        ''' <summary>
        ''' While True, OnCompteElements skips _Lot.TrierFactures. It is cleared only at the end of
        ''' FormLoaded.
        ''' </summary>
        Private _BSuspendOnCompteElement As Boolean

        Private ReadOnly _FactureUIWorker As IEditionFactureUIWorker

        ''' <summary>
        ''' Both flags are set right after InitializeComponent, before any control is filled, so
        ''' handlers fired by the designer or by FillAnnees stay inactive.
        ''' </summary>
        Public Sub New(lot As LotPaiements, factureUIWorker As IEditionFactureUIWorker)

            ' Cet appel est requis par le concepteur.
            InitializeComponent()

            _BSuspendDataLoading = True
            _BSuspendOnCompteElement = True

            If lot Is Nothing Then Throw New ArgumentNullException("lot")
            If factureUIWorker Is Nothing Then Throw New ArgumentNullException("factureUIWorker")

            _FactureUIWorker = factureUIWorker
            _Lot = lot
            ' The batch collection runs with this flag off before it is bound. RetirerLot later
            ' removes items from it through dBind_RecusRattachees.RemoveCurrent.
            _Lot.Factures.DeleteOnListRemove = False

            ' Offers the batch year and the three years before it: for a batch of year 2024 this
            ' gives 2021 to 2024. Any AnneeChanged raised here is ignored because loading is still
            ' suspended.
            ctlCampagne.FillAnnees(_Lot.Annee.AnneeNumber - 3, _Lot.Annee.AnneeNumber)

            If _Lot Is Nothing Then
                dBind_Lot.DataSource = GetType(LotPaiements)
            Else
                dBind_Lot.DataSource = _Lot
            End If
        End Sub

#Region "Form events"

        ''' <summary>
        ''' Order matters: loading is released first, then categories are loaded. A category
        ''' selected there can raise ValueChanged, which reaches LoadFacturesRattachables. Sorting
        ''' on recount is enabled only afterwards.
        ''' </summary>
        Private Sub DetailLotPaiements_FormLoaded(sender As Object, e As EventArgs) Handles MyBase.FormLoaded
            CursorSetDefaut()
            _BSuspendDataLoading = False
            LoadCategoriePrestation()
            _BSuspendOnCompteElement = False
        End Sub

        Private Sub Btn_Fermer_Click(sender As Object, e As EventArgs) Handles Btn_Fermer.Click
            Me.Close()
        End Sub

        ''' <summary>
        ''' Opens the order dialog for the chosen bon. Unlike btnViewCommande_Click, no
        ''' CommandeUpdated handler is attached, so the pending list is not refreshed from here.
        ''' </summary>
        Private Sub Btn_New_Click(sender As Object, e As EventArgs) Handles Btn_New.Click
            Dim bon = DirectCast(cmbNewCde.SelectedModel, BonCommande)

            If bon IsNot Nothing Then
                Using ff As New Lordaren.Facturation.Winforms.Krypton.Forms.Commandes.MajCommande(bon, _FactureUIWorker)
                    ff.ShowDialog(InitialFormPosition.CenterOnParent, Me)
                End Using
            End If
        End Sub

        Private Sub Btn_AjouterLot_Click(sender As Object, e As EventArgs) Handles Btn_AjouterLot.Click
            AjouterLot()
        End Sub

        Private Sub Btn_RetirerLot_Click(sender As Object, e As EventArgs) Handles Btn_RetirerLot.Click
            RetirerLot()
        End Sub

        Private Sub Btn_Up_Click(sender As Object, e As EventArgs) Handles Btn_Up.Click
            ' The position is captured before the move because the reset and sort below can change
            ' the current row.
            Dim inc As Integer = dBind_RecusRattachees.Position
            _Lot.Factures.MoveItem(_Lot.Factures(inc), GallaTor.Objets.Core.CollectionItemMovingDirection.Up)

            _Lot.RenumeroterFactures()
            _Lot.Factures.SaveToDatabase()
            _Lot.TrierFactures()
            dBind_Lot.ResetBindings(False)

            dBind_RecusRattachees.MovePrevious()
            ' Rule for the second step back: with five rows and inc = 2, MovePrevious runs twice.
            ' With inc = 4 (the last row) or inc = 0, it runs once. And evaluates both sides.
            If inc >= 1 And inc <> dBind_RecusRattachees.Count - 1 Then dBind_RecusRattachees.MovePrevious()

            CompteElements()
        End Sub

        Private Sub Btn_Down_Click(sender As Object, e As EventArgs) Handles Btn_Down.Click
            ' Mirrors Btn_Up_Click: move, renumber, save, sort and rebind. The cursor then takes a
            ' single step forward.
            Dim inc As Integer = dBind_RecusRattachees.Position
            _Lot.Factures.MoveItem(_Lot.Factures(inc), GallaTor.Objets.Core.CollectionItemMovingDirection.Down)

            _Lot.RenumeroterFactures()
            _Lot.Factures.SaveToDatabase()
            _Lot.TrierFactures()
            dBind_Lot.ResetBindings(False)

            dBind_RecusRattachees.MoveNext()

            CompteElements()
        End Sub

        Private Sub btnViewCommande_Click(sender As Object, e As EventArgs) Handles btnViewCommande.Click
            Dim fact = TryCast(dBindFacturesEnCours.Current, Facture)

            If fact IsNot Nothing Then
                Using f As New Lordaren.Facturation.Winforms.Krypton.Forms.Commandes.MajCommande(fact.Commande.Copy, _FactureUIWorker)
                    ' The handler is attached only for the dialog's lifetime and removed before
                    ' the dialog is disposed.
                    AddHandler f.CommandeUpdated, AddressOf CommandeUpdated
                    f.ShowDialog(InitialFormPosition.CenterOnParent, Me)
                    RemoveHandler f.CommandeUpdated, AddressOf CommandeUpdated
                End Using
            End If
        End Sub

        Private Sub Btn_SupprimerCde_Click(sender As Object, e As EventArgs) Handles Btn_SupprimerCde.Click
            Dim fact = TryCast(dBindFacturesEnCours.Current, Facture)
            Dim cde = fact?.Commande

            If cde IsNot Nothing Then

                ' Loading stays suspended while the confirmation question is shown. It is released
                ' on both answers before any deletion.
                _BSuspendDataLoading = True
                If UserMessage.MessageQuestion(MessageQuestionType.OuiNon,
                                           "Demande de confirmation",
                                           $"Vous êtes sur le point de supprimer la commande <{cde.LibelleNumeroCommandeComplet}>.{Environment.NewLine}Voulez-vous réellement supprimer cette commande ?") = UserMessageResponse.Non Then
                    _BSuspendDataLoading = False
                    Exit Sub
                End If

                _BSuspendDataLoading = False
                ' AndAlso saves only when Delete returned True. The pending list is reloaded only
                ' when both steps succeed.
                If cde.Delete AndAlso cde.SaveToDatabase Then
                    LoadFacturesRattachables()
                End If
            End If
        End Sub

        Private Sub dGrid_FacturesEnCours_DoubleClick(sender As Object, e As EventArgs) Handles dGrid_FacturesEnCours.DoubleClick
            Me.AjouterLot()
        End Sub

        Private Sub dGrid_RecusRattachees_DoubleClick(sender As Object, e As EventArgs) Handles dGrid_RecusRattachees.DoubleClick
            Me.RetirerLot()
        End Sub

        Private Sub dGrid_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles dGrid_RecusRattachees.DataError,
            dGrid_FacturesEnCours.DataError

            ' Only display-context errors are cancelled. Errors in other contexts are left to the
            ' grid's own handling.
            If e.Context = DataGridViewDataErrorContexts.Display Then
                e.Cancel = True
            End If
        End Sub

        Private Sub CommandeUpdated(sender As Object, e As CommandeUpdatedEventArgs)

            ' Requires a loaded pending list and a selected category. Otherwise the notification
            ' is ignored.
            If _FacturesRattachables IsNot Nothing AndAlso e.CurrentCommande IsNot Nothing Then

                Dim fact As Facture = e.CurrentCommande.Facture

                If fact IsNot Nothing AndAlso DirectCast(cmbCategorie.SelectedModel, CategoriePrestation) IsNot Nothing Then

                    Dim index As Integer = _FacturesRattachables.FindObjectIndexByDatabasePrimaryKey(fact.IdFacture)

                    Select Case e.Action

                        Case ActionRealiseSurObjet.CreationObjet
                            ' A created order goes through the same filter as an invoice taken out
                            ' of the batch. That call may replace _FacturesRattachables with a new
                            ' sorted instance.
                            EssayerAjoutFactureAttente(fact)

                        Case ActionRealiseSurObjet.Modification
                            ' A modified order whose invoice is not in the pending list (index -1)
                            ' ends the handler. SelectNone and the recount are then skipped.
                            If index = -1 Then Exit Sub
                            _FacturesRattachables(index) = e.CurrentCommande.Facture
                    End Select

                    _FacturesRattachables.SelectNone()
                    CompteElements()
                End If
            End If
        End Sub

        ''' <summary>
        ''' Order buttons follow the pending grid's current row. Deletion also requires an order
        ''' that is not validated. Every batch-editing button is off once the batch has a
        ''' validation.
        ''' </summary>
        Private Sub MajAffiche()

            Dim fact = TryCast(dBindFacturesEnCours.Current, Facture)
            Dim cde = fact?.Commande

            btnViewCommande.Enabled = cde IsNot Nothing
            Btn_SupprimerCde.Enabled = cde IsNot Nothing AndAlso Not cde.CommandeValidee
            If _Lot Is Nothing OrElse _Lot.HasValidation Then

                Btn_AjouterLot.Enabled = False
                Btn_RetirerLot.Enabled = False
                Btn_Up.Enabled = False
                Btn_Down.Enabled = False
                Btn_New.Enabled = False
            Else
                Btn_New.Enabled = cmbNewCde.Count > 0
                Btn_AjouterLot.Enabled = dBindFacturesEnCours.Current IsNot Nothing
                Btn_RetirerLot.Enabled = dBind_RecusRattachees.Current IsNot Nothing

                If dBind_RecusRattachees.Current Is Nothing Then
                    Btn_Up.Enabled = False
                    Btn_Down.Enabled = False
                Else
                    ' With one row nothing can move. With three rows, position 0 enables only
                    ' Down, position 2 only Up, and position 1 both.
                    If dBind_RecusRattachees.Count = 1 Then
                        Btn_Up.Enabled = False
                        Btn_Down.Enabled = False
                    Else
                        Btn_Down.Enabled = dBind_RecusRattachees.Position < dBind_RecusRattachees.Count - 1
                        Btn_Up.Enabled = dBind_RecusRattachees.Position > 0
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Refreshes the status counts and the button states. The batch is sorted first only after
        ''' loading has finished.
        ''' </summary>
        Protected Overrides Sub OnCompteElements(e As EventArgs)
            MyBase.OnCompteElements(e)
            If Not _BSuspendOnCompteElement Then _Lot.TrierFactures()
            StatusSetInfo(FormIcons.Information, "Nb commandes rattachables : {0} - Nb commandes rattachées : {1}", dBindFacturesEnCours.Count, dBind_RecusRattachees.Count)
            MajAffiche()
            CursorSetDefaut()
        End Sub

#End Region

        Private Sub LoadCategoriePrestation()
            If _BSuspendDataLoading Then Exit Sub

            ' A batch lacking a year or an organisme leaves the category combo empty.
            If _Lot Is Nothing OrElse
                _Lot.Annee Is Nothing OrElse
                _Lot.Organisme Is Nothing Then

                cmbCategorie.Clear()
            Else

                Dim cats = CategoriePrestationCollection.Load(_Lot.Organisme, False)

                If cats IsNot Nothing AndAlso cats.Count > 0 Then

                    ' Categories are ordered by label and keyed by IdCategorie, with the category
                    ' object kept as the item model.
                    Dim sorted = From cat In cats
                                 Select cat Order By cat.LibelleCategorie

                    Dim items As New StringComboItemCollection

                    For Each cat In CategoriePrestationCollection.NewInstance(sorted)
                        items.Add(cat.IdCategorie, cat.LibelleCategorie, cat)
                    Next

                    cmbCategorie.Initialize(items)
                Else
                    cmbCategorie.Clear()
                End If
            End If
        End Sub

        Private Sub LoadBons(an As Annee, cat As CategoriePrestation)
            If _BSuspendDataLoading Then Exit Sub

            ' The combo is cleared before the checks, so a missing year or category leaves no
            ' stale bons offered.
            cmbNewCde.Clear()

            If an Is Nothing Or cat Is Nothing Then Exit Sub

            Dim bons = CatalogueBonCommande.NewInstance.GetBons(cat, an)

            Dim items As New IntegerComboItemCollection
            For Each b In bons
                items.Add(b.IdPrestation, b.LibellePrestation, b)
            Next

            cmbNewCde.Initialize(items)

            MajAffiche()
        End Sub

        ''' <summary>
        ''' Needs both a year and a selected category. It reloads the bons and then the pending
        ''' invoices, and finishes with a recount. HandleBaseFormEvents is passed as the load
        ''' callback. BeginExecQueryAction and BeginLoadDataAction below set the status texts for
        ''' the query and load stages.
        ''' </summary>
        Private Sub LoadFacturesRattachables()
            If _BSuspendDataLoading Then Exit Sub

            If ctlCampagne.Annee Is Nothing Then Exit Sub

            Dim cat = TryCast(cmbCategorie.SelectedModel, CategoriePrestation)
            If cat Is Nothing Then
                Exit Sub
            End If

            CursorSetHourglass()

            Me.ResetActions()

            LoadBons(ctlCampagne.Annee, cat)

            If ctlCampagne.Annee Is Nothing Or cat Is Nothing Then
                _FacturesRattachables = Nothing
            Else
                _FacturesRattachables = FactureCollection.LoadEncoursForLotPaiements(ctlCampagne.Annee,
                                                                                     cat,
                                                                                     AddressOf HandleBaseFormEvents)

                ' Same DeleteOnListRemove setting as every rebuilt instance in AjouterLot and
                ' EssayerAjoutFactureAttente.
                _FacturesRattachables.DeleteOnListRemove = False
            End If

            If _FacturesRattachables Is Nothing Then
                dBindFacturesEnCours.DataSource = GetType(Facture)
            Else
                dBindFacturesEnCours.DataSource = _FacturesRattachables
            End If

            dBindFacturesEnCours.ResetBindings(False)
            CompteElements()
            CursorSetDefaut()
        End Sub

        ''' <summary>
        ''' Each step stops at the first failure, leaving both grids unchanged if attaching or
        ''' saving fails.
        ''' </summary>
        Private Sub AjouterLot()
            If _Lot Is Nothing OrElse _Lot.HasValidation Then Exit Sub

            Dim fact = DirectCast(dBindFacturesEnCours.Current, Facture)
            If fact Is Nothing Then Exit Sub
            ' The new order number is the batch count plus one: with four invoices attached, the
            ' invoice gets 5. CShort throws OverflowException once the count passes 32766.
            If Not fact.RattacherLotPaiements(_Lot, CShort(_Lot.Factures.Count + 1)) Then Exit Sub
            If Not fact.SaveToDatabase Then Exit Sub
            fact.Reload()

            _Lot.Factures.Add(fact)
            dBindFacturesEnCours.RemoveCurrent()
            ' After RemoveCurrent, the pending collection is rebuilt sorted by NumeroTiers and
            ' rebound, so the grid shows the sorted copy.
            _FacturesRattachables = FactureCollection.NewInstance(From fa In _FacturesRattachables
                                                                  Order By fa.NumeroTiers)
            _FacturesRattachables.DeleteOnListRemove = False
            dBindFacturesEnCours.DataSource = _FacturesRattachables
            _Lot.TrierFactures()
            dBind_Lot.ResetBindings(False)
            Me.CompteElements()
        End Sub

        Private Sub EssayerAjoutFactureAttente(fact As Facture)
            If fact Is Nothing Then Exit Sub

            Dim cat = DirectCast(cmbCategorie.SelectedModel, CategoriePrestation)

            If cat Is Nothing Then Exit Sub

            ' An invoice returns to the pending list only when its category and organisme match
            ' the selected category and EstRecu is True. And evaluates all three conditions.
            If fact.CodeCategoriePrestation = cat.IdCategorie And
                fact.CodeOrganisme = cat.CodeOrganisme And
                fact.EstRecu Then

                ' 20.1.0 - Ajout de seulement les commandes reçues
                _FacturesRattachables.Add(fact)
                _FacturesRattachables = FactureCollection.NewInstance(From fa In _FacturesRattachables
                                                                      Order By fa.NumeroTiers)
                _FacturesRattachables.DeleteOnListRemove = False
                dBindFacturesEnCours.DataSource = _FacturesRattachables
            End If
        End Sub

        ''' <summary>
        ''' The invoice is detached and saved before it leaves the batch grid. A failed detach or
        ''' save keeps it in place.
        ''' </summary>
        Private Sub RetirerLot()
            If _Lot Is Nothing OrElse _Lot.HasValidation Then Exit Sub

            Dim fact = DirectCast(dBind_RecusRattachees.Current, Facture)
            If fact Is Nothing Then Exit Sub
            If Not fact.OterRattachementLotPaiements Then Exit Sub
            If Not fact.SaveToDatabase Then Exit Sub

            dBind_RecusRattachees.RemoveCurrent()
            fact.Reload()

            ' Re-offers the detached invoice to the pending list, subject to the category,
            ' organisme and received filter.
            EssayerAjoutFactureAttente(fact)

            ' The remaining batch invoices are renumbered and sorted, then both grids are rebound
            ' before the recount.
            _Lot.RenumeroterFactures()
            _Lot.TrierFactures()
            dBindFacturesEnCours.ResetBindings(False)
            dBind_Lot.ResetBindings(False)
            Me.CompteElements()
        End Sub

        Protected Overrides Sub BeginExecQueryAction(e As BeginExecQueryEventArgs)
            MyBase.BeginExecQueryAction(e)
            Me.StatusSetInfo(FormIcons.Loupe, "Recherche des commandes rattachables ...")
        End Sub

        Protected Overrides Sub BeginLoadDataAction(e As BeginLoadDataEventArgs)
            MyBase.BeginLoadDataAction(e)
            Me.StatusSetInfo(FormIcons.Import, "Chargement des commandes rattachables ...")
        End Sub

        ''' <summary>
        ''' A change of year or of category reloads the bons and the pending invoices, unless
        ''' loading is still suspended.
        ''' </summary>
        Private Sub ctlCampagne_AnneeChanged(sender As Object, e As EventArgs) Handles ctlCampagne.AnneeChanged
            LoadFacturesRattachables()
        End Sub

        Private Sub cmbCategorie_ValueChanged(sender As Object, e As EventArgs) Handles cmbCategorie.ValueChanged
            LoadFacturesRattachables()
        End Sub

        ''' <summary>
        ''' A change of current row in either grid refreshes the button states through MajAffiche.
        ''' </summary>
        Private Sub dBind_RecusRattachees_CurrentChanged(sender As Object, e As EventArgs) Handles dBind_RecusRattachees.CurrentChanged
            MajAffiche()
        End Sub

        Private Sub dBindCommandesEnCours_CurrentChanged(sender As Object, e As EventArgs) Handles dBindFacturesEnCours.CurrentChanged
            MajAffiche()
        End Sub

    End Class
End Namespace
