' Lists the ATM bordereaux for a selected year and organisme in a grid, and hosts a user control
' that edits them. The grid reads a binding source whose data is the `_Bords` collection. That
' collection is reloaded whenever the year or organisme changes, after those codes are pushed to
' the user control and the control is reset. The control's update events patch `_Bords` in place.
' Its action requests open modal detail dialogs and then write the bordereau back into the list.
' Base form events are connected to the control on Load and disconnected on closing.
Imports GallaTor.Winforms
Imports GallaTor.Winforms.Krypton.Forms
Imports GallaTor.UI.Core
Imports GallaTor.Objets.Core
Imports GallaTor.Data
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.UI

Namespace Facturation.Winforms.Krypton.Forms.Compta
    Public NotInheritable Class GestBordereauAtm
        Inherits BaseForm
        ''' <summary>
        ''' Used only by the bilan dialog opened from an action request.
        ''' </summary>
        Private ReadOnly _FactureUIWorker As Facturation.UIWorkers.IEditionFactureUIWorker
        ''' <summary>
        ''' Stays Nothing until `LoadLots` succeeds, then is replaced by a new collection on each
        ''' reload.
        ''' </summary>
        Private _Bords As BordereauAtmCollection

        Public Sub New(ByVal factureUIWorker As Facturation.UIWorkers.IEditionFactureUIWorker)
            MyBase.New()
            InitializeComponent()

            ' The check runs after `InitializeComponent`, so the designer controls already exist
            ' when a null worker is rejected.
            If factureUIWorker Is Nothing Then Throw New ArgumentNullException("factureUIWorker")
            _FactureUIWorker = factureUIWorker

            _Bords = Nothing
        End Sub

        ''' <summary>
        ''' `LoadLots` returns early until `Me.Loaded` is set, so the first real load happens here
        ''' rather than in `Load`.
        ''' </summary>
        Private Sub For_FormLoaded(ByVal sender As Object, ByVal e As EventArgs) Handles Me.FormLoaded
            Me.LoadLots()
        End Sub

        Private Sub For_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
            Me.ctlAnnee.FillAnnees(2009)
            Me.MajAffiche()

            Me.InitBords()
            ' `_Bords` is still Nothing at this point, so the grid stays empty until `LoadLots`
            ' runs.
            Me.dBindBordereau.DataSource = Me._Bords

            ' Paired with the disconnection in `FormClosing`, so the control's base form events
            ' are not left attached after the form closes.
            ConnectBaseFormEvents(ucMajBordereauATM)
        End Sub

        Private Sub GestLotsPaiements_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
            DisconnectBaseFormEvents(ucMajBordereauATM)
        End Sub

        Private Sub dGrid_Cotisations_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles dGrid_Bordereaux.DoubleClick
            Dim selectedBordereau As BordereauAtm
            selectedBordereau = TryCast(dBindBordereau.Current, BordereauAtm)

            If selectedBordereau IsNot Nothing Then
                Me.ucMajBordereauATM.LoadBord(selectedBordereau)
            End If
        End Sub

        Private Sub Btn_Fermer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_Fermer.Click
            Me.Close()
        End Sub

        Private Sub InitBords()
            ' With automatic columns off, only the columns defined in the designer are shown.
            Me.dGrid_Bordereaux.AutoGenerateColumns = False
            Me.dGrid_Bordereaux.DataSource = Me.dBindBordereau
        End Sub

        Private Sub MajAffiche()
            Me.CompteElements()
        End Sub

        Private Sub ConnectUserControlProps()
            ' When no year or organisme is selected, the control receives an empty code instead of
            ' Nothing.
            Me.ucMajBordereauATM.CodeAnnee = If(Me.ctlAnnee.Annee Is Nothing, String.Empty, Me.ctlAnnee.Annee.Notation2Chiffres)
            Me.ucMajBordereauATM.CodeOrganisme = If(Me.ctlOrganisme.Organisme Is Nothing, String.Empty, Me.ctlOrganisme.Organisme.IdOrganisme)
        End Sub

        Private Sub LoadLots()
            If Not Me.Loaded Then Exit Sub
            ' Both selectors must have a value, because the collection load needs both the year
            ' and the organisme.
            If Me.ctlAnnee.Annee Is Nothing OrElse Me.ctlOrganisme.Organisme Is Nothing Then Exit Sub

            Me.ResetActions()

            ' `HandleBaseFormEvents` is passed as the callback for the load, and the
            ' `BeginExecQueryAction` and `BeginLoadDataAction` overrides below set the status text
            ' for those stages.
            Me._Bords = BordereauAtmCollection.Load(Me.ctlAnnee.Annee, Me.ctlOrganisme.Organisme, AddressOf HandleBaseFormEvents)
            ' A Nothing result becomes an empty collection, so binding and counting never see
            ' Nothing. Otherwise the list is rebuilt in descending `LibelleNumeroOrdre` order.
            Me._Bords = If(Me._Bords Is Nothing, BordereauAtmCollection.NewInstance, BordereauAtmCollection.NewInstance(Me._Bords.OrderByDescending(Function(bord) bord.LibelleNumeroOrdre)))
            Me.dBindBordereau.DataSource = Me._Bords
            Me.InitBords()
            Me.MajAffiche()
        End Sub

        Protected Overrides Sub OnCompteElements(e As System.EventArgs)
            MyBase.OnCompteElements(e)
            ' The count comes from the binding source, so it matches the rows the grid shows.
            StatusSetInfo(FormIcons.Information, "Nb bordereaux ATM : {0}", Me.dBindBordereau.Count)
        End Sub

        Protected Overrides Sub BeginExecQueryAction(e As BeginExecQueryEventArgs)
            MyBase.BeginExecQueryAction(e)

            StatusSetInfo(FormIcons.Loupe, "Recherche des bordereaux ATM ...")
        End Sub

        Protected Overrides Sub BeginLoadDataAction(e As BeginLoadDataEventArgs)
            MyBase.BeginLoadDataAction(e)

            StatusSetInfo(FormIcons.Import, "Chargement des bordereaux ATM ...")
        End Sub

        Private Sub ucMajBordereauATM_BordereauATMUpdated(sender As Object, e As BordereauAtmUpdatedEventArgs) Handles ucMajBordereauATM.BordereauAtmUpdated
            If e.CurrentBordereauAtm Is Nothing Then Exit Sub

            Dim idx As Integer

            ' Items are matched by `ObjectId` rather than by reference, and a bordereau not found
            ' in the current list is ignored.
            Select Case e.Action
                Case ActionRealiseSurObjet.Creation
                    ' A new bordereau goes at the head of the list, and moving the position to 0
                    ' selects it.
                    Me._Bords.Insert(0, e.CurrentBordereauAtm)
                    Me.dBindBordereau.Position = 0

                Case ActionRealiseSurObjet.Modifie
                    idx = Me._Bords.FindObjectIndexByGuid(e.CurrentBordereauAtm.ObjectId)
                    If idx = -1 Then Exit Sub

                    Me._Bords.Item(idx) = e.CurrentBordereauAtm

                Case ActionRealiseSurObjet.Supprime
                    idx = Me._Bords.FindObjectIndexByGuid(e.CurrentBordereauAtm.ObjectId)
                    If idx = -1 Then Exit Sub

                    Me._Bords.RemoveAt(idx)

                ' These actions leave the list unchanged, but the bindings and count below are
                ' still refreshed.
                Case ActionRealiseSurObjet.Aucune, ActionRealiseSurObjet.Lecture

            End Select

            ' Passing False refreshes item values without re-reading the schema, which is enough
            ' after an insert, replace or removal.
            Me.dBindBordereau.ResetBindings(False)
            Me.CompteElements()
        End Sub

        Private Sub ucMajBordereauATM_BordereauATMActionRequested(sender As Object, e As BordereauAtmEventArgs) Handles ucMajBordereauATM.BordereauAtmActionRequested
            If e.CurrentBordereauAtm Is Nothing Then Exit Sub

            Select Case e.Action
                Case BordereauAtmAction.NonDefini
                    Exit Sub

                Case BordereauAtmAction.ShowDetailTitres
                    Dim idx As Integer

                    ' The dialog is modal. The bordereau from the event is written back at its
                    ' matching index only after the dialog closes.
                    Using frmBord As New DetailBodereauAtm(e.CurrentBordereauAtm, ModeConstitutionBordAtm.Factures)
                        frmBord.ShowDialog(GallaTor.Winforms.Core.InitialFormPosition.CenterScreen, Me)
                    End Using

                    ' Unlike the update handler, no `ResetBindings` follows this replacement, so
                    ' the grid is not refreshed here.
                    idx = Me._Bords.FindObjectIndexByGuid(e.CurrentBordereauAtm.ObjectId)
                    If idx = -1 Then Exit Sub

                    Me._Bords.Item(idx) = e.CurrentBordereauAtm

                Case BordereauAtmAction.ShowDetailBordereau
                    Dim idx As Integer

                    ' Same flow as the titres case, but the dialog is opened in Bordereaux mode
                    ' instead of Factures mode.
                    Using frmBord As New DetailBodereauAtm(e.CurrentBordereauAtm, ModeConstitutionBordAtm.Bordereaux)
                        frmBord.ShowDialog(GallaTor.Winforms.Core.InitialFormPosition.CenterScreen, Me)
                    End Using

                    idx = Me._Bords.FindObjectIndexByGuid(e.CurrentBordereauAtm.ObjectId)
                    If idx = -1 Then Exit Sub

                    Me._Bords.Item(idx) = e.CurrentBordereauAtm

                Case BordereauAtmAction.ShowBilan
                    Dim idx As Integer

                    ' The bilan dialog is the only one that receives the facture worker.
                    Using frmBord As New DetailLot(e.CurrentBordereauAtm, Me._FactureUIWorker)
                        frmBord.ShowDialog(GallaTor.Winforms.Core.InitialFormPosition.CenterScreen, Me)
                    End Using

                    idx = Me._Bords.FindObjectIndexByGuid(e.CurrentBordereauAtm.ObjectId)
                    If idx = -1 Then
                        Exit Sub
                    End If

                    Me._Bords.Item(idx) = e.CurrentBordereauAtm
            End Select
        End Sub

        Private Sub ctlAnnee_AnneeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ctlAnnee.AnneeChanged
            Me.ConnectUserControlProps()
            ' The control is reset before the reload, so it no longer holds a bordereau from the
            ' previous selection.
            Me.ucMajBordereauATM.Reset()
            Me.LoadLots()
        End Sub

        Private Sub ctlOrganisme_OrganismeChanged(sender As Object, e As EventArgs) Handles ctlOrganisme.OrganismeChanged
            Me.ConnectUserControlProps()
            Me.ucMajBordereauATM.Reset()

            Me.LoadLots()
        End Sub
    End Class
End Namespace
