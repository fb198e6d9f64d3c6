' Shows, in a grid, the debt-transfer slips for one organisme and one year, and hands edits to the
' embedded ucMajBordereauATM control. The list loads only after the form is loaded and both
' selectors have a value. It is then sorted by LibelleNumeroOrdre, highest first, and bound to
' dBindBordereau, which feeds the grid. Adds, edits and deletions reported by the control are
' applied to the list in memory rather than reloading it. Changing the year or the organisme
' pushes the new codes to the control, resets it and reloads the list.
Imports System.ComponentModel
Imports Lordaren.Facturation.Core
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.UI
Imports Lordaren.Facturation.UIWorkers
Imports GallaTor.Data
Imports GallaTor.Objets.Core
Imports GallaTor.UI.Core
Imports Lordaren.Elevage.Core
Imports GallaTor.Winforms.Core
Imports GallaTor.Winforms.Krypton.Forms

Namespace Facturation.Winforms.Krypton.Forms.Compta
    Public NotInheritable Class GestBordereauTransDetteAtm
        Inherits BaseForm
#Region "Private objects"

        ''' <summary>
        ''' Replaced on every reload, so dBindBordereau.DataSource must be reassigned each time or
        ''' the grid keeps showing the old list; Nothing until the first successful LoadLots.
        ''' </summary>
        Private _Bords As BordereauTransDetteAtmCollection
        ''' <summary>
        ''' Used only to build the print dialog for the abandonment letter.
        ''' </summary>
        Private ReadOnly _FactureUIWorker As IEditionFactureUIWorker

#End Region

#Region "Constructor"

        Public Sub New(ByVal factureUIWorker As IEditionFactureUIWorker)
            MyBase.New()

            'Cet appel est requis par le concepteur.
            InitializeComponent()

            If factureUIWorker Is Nothing Then Throw New ArgumentNullException("factureUIWorker")
            _FactureUIWorker = factureUIWorker
        End Sub

#End Region

#Region "Form Event handlers"

        ''' <summary>
        ''' LoadLots returns at once while Me.Loaded is False, so the first query happens here
        ''' rather than in For_Load.
        ''' </summary>
        Private Sub For_FormLoaded(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.FormLoaded
            LoadLots()
        End Sub

        Private Sub For_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
            ctlAnnee.FillAnnees(2009)
            MajAffiche()

            InitBords()
            ' The grid is bound to the binding source, not to the collection, so later swaps of
            ' _Bords only need the binding source updated.
            dBindBordereau.DataSource = _Bords

            ' Paired with the disconnect in FormClosing so the control's events stop reaching this
            ' form once it closes.
            ConnectBaseFormEvents(ucMajBordereauATM)
        End Sub

        Private Sub GestLotsPaiements_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
            DisconnectBaseFormEvents(ucMajBordereauATM)
        End Sub

#End Region

#Region "Faire un action depuis la grille"

        Private Sub dGrid_Cotisations_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles dGrid_Bordereaux.DoubleClick
            ' Gives Nothing when no row is current, so a double-click on an empty grid does
            ' nothing.
            Dim curBord = TryCast(dBindBordereau.Current, BordereauTransDetteAtm)
            If curBord Is Nothing Then Exit Sub
            ucMajBordereauATM.LoadBord(curBord)
        End Sub

#End Region

#Region "Bouton Fermer"

        Private Sub Btn_Fermer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_Fermer.Click
            Me.Close()
        End Sub

#End Region

#Region "Private methods"

        Private Sub InitBords()
            dGrid_Bordereaux.AutoGenerateColumns = False
            dGrid_Bordereaux.DataSource = dBindBordereau
        End Sub

        Private Sub MajAffiche()
            CompteElements()
        End Sub

        Private Sub ConnectUserControlProps()
            ' Each code falls back to an empty string when its selector has no value.
            ucMajBordereauATM.CodeAnnee = If(ctlAnnee.Annee Is Nothing, String.Empty, ctlAnnee.Annee.Notation2Chiffres)
            ucMajBordereauATM.CodeOrganisme = If(ctlOrganisme.Organisme Is Nothing, String.Empty, ctlOrganisme.Organisme.IdOrganisme)
        End Sub

#End Region

#Region "Barre de status"

        Protected Overrides Sub OnCompteElements(ByVal e As EventArgs)
            MyBase.OnCompteElements(e)

            ' Counts through the binding source, so the figure matches the rows the grid shows.
            StatusSetInfo(FormIcons.Information, "Nb bordereaux de transfert dette ATM : {0}", dBindBordereau.Count)
        End Sub

        Protected Overrides Sub BeginExecQueryAction(ByVal e As BeginExecQueryEventArgs)
            MyBase.BeginExecQueryAction(e)
            StatusSetInfo(FormIcons.Loupe, "Recherche des bordereaux de transfert de dette à l'ATM ...")
        End Sub

        Protected Overrides Sub BeginLoadDataAction(ByVal e As BeginLoadDataEventArgs)
            MyBase.BeginLoadDataAction(e)
            StatusSetInfo(FormIcons.Import, "Chargement des bordereaux de transfert de dette à l'ATM ...")
        End Sub

#End Region

#Region "Bordereau de transfert de dette ATM modifié"

        Private Sub ucMajBordereauATM_BordereauTransDetteATMUpdated(ByVal sender As Object, ByVal e As BordereauTransDetteAtmUpdatedEventArgs) Handles ucMajBordereauATM.BordereauTransDetteAtmUpdated
            ' Every branch works on the slip carried by the event, so an event without one is
            ' dropped.
            If e.CurrentBordereauTransDetteAtm Is Nothing Then Return

            Dim i As Integer
            Select Case e.Action
                Case ActionRealiseSurObjet.AJOUT
                    ' Inserting at index 0 keeps newly added slips at the top, as in the loaded
                    ' order, and Position = 0 selects the new slip.
                    _Bords.Insert(0, e.CurrentBordereauTransDetteAtm)
                    dBindBordereau.Position = 0
                Case ActionRealiseSurObjet.MODIFICATION
                    ' Matched by ObjectId rather than by reference, so the event may carry a
                    ' different instance; a slip that is not in the loaded list leaves the list,
                    ' the grid and the count unchanged.
                    i = _Bords.FindObjectIndexByGuid(e.CurrentBordereauTransDetteAtm.ObjectId)
                    If i = -1 Then Return
                    _Bords(i) = e.CurrentBordereauTransDetteAtm
                Case ActionRealiseSurObjet.SUPPRESSION
                    i = _Bords.FindObjectIndexByGuid(e.CurrentBordereauTransDetteAtm.ObjectId)
                    If i = -1 Then Return
                    _Bords.RemoveAt(i)
            End Select
            ' False means only the items are refreshed; the columns are unchanged.
            dBindBordereau.ResetBindings(False)

            CompteElements()
        End Sub

        Private Sub ucMajBordereauATM_BordereauTransDetteATMActionRequested(ByVal sender As Object, ByVal e As BordereauTransDetteAtmEventArgs) Handles ucMajBordereauATM.BordereauTransDetteAtmActionRequested
            If e.CurrentBordereauTransDetteAtm Is Nothing Then Return

            Dim i As Integer
            Select Case e.Action
                Case BordereauTransDetteAtmAction.ShowDetailCotisations
                    Using fMaj As New DetailBodereauTransDetteAtm(e.CurrentBordereauTransDetteAtm)
                        fMaj.ShowDialog(InitialFormPosition.CenterParent, Me)
                    End Using
                    ' After the dialog closes, the event's instance replaces the list entry; no
                    ' ResetBindings call follows here.
                    i = _Bords.FindObjectIndexByGuid(e.CurrentBordereauTransDetteAtm.ObjectId)
                    If i = -1 Then Return
                    _Bords(i) = e.CurrentBordereauTransDetteAtm
                Case BordereauTransDetteAtmAction.ShowPrintLettreAbandonCvo
                    Using fMaj As New DetailFactPrint(e.CurrentBordereauTransDetteAtm, TypeFactDoc.LettreAbandonCvo, _FactureUIWorker)
                        fMaj.ShowDialog(InitialFormPosition.CenterParent, Me)
                    End Using
            End Select
        End Sub

#End Region

#Region "Sélection de l'organisme/exercice comptable"

        Private Sub ctlAnnee_AnneeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ctlAnnee.AnneeChanged
            ConnectUserControlProps()
            ' Resetting before the reload means the control no longer holds a slip from the
            ' previous year or organisme.
            ucMajBordereauATM.Reset()
            LoadLots()
        End Sub

        Private Sub ctlOrganisme_OrganismeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ctlOrganisme.OrganismeChanged
            ConnectUserControlProps()
            ucMajBordereauATM.Reset()
            LoadLots()
        End Sub

#End Region

#Region "Query Lots"

        Private Sub LoadLots()
            ' Each guard returns silently, leaving the previous list and the grid as they were.
            If Me.Loaded = False Then Return
            If ctlAnnee.Annee Is Nothing Then Return
            If ctlOrganisme.Organisme Is Nothing Then Return

            ResetActions()
            _Bords = BordereauTransDetteAtmCollection.Load(ctlOrganisme.Organisme, ctlAnnee.Annee, AddressOf HandleBaseFormEvents)
            ' A Nothing result becomes an empty collection, so the binding source is never given
            ' Nothing after a load.
            _Bords = If(_Bords IsNot Nothing, BordereauTransDetteAtmCollection.NewInstance(_Bords.OrderByDescending(Function(bord) bord.LibelleNumeroOrdre)), BordereauTransDetteAtmCollection.NewInstance)
            dBindBordereau.DataSource = _Bords
            ' Reapplies the grid settings and the link to the binding source after the swap.
            InitBords()
            ' Refreshes the status-bar count for the newly loaded list.
            MajAffiche()
        End Sub

#End Region

    End Class
End Namespace
