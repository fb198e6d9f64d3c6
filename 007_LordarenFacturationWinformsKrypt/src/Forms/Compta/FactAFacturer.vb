' Lists the services awaiting invoicing for a chosen year, organisation and invoice type. It lets
' the user pick which pending invoices to include, then opens a dialog that creates a billing
' request from that selection. Each selector change goes through LoadPrestations, which rebinds
' dBindPrestNbToFact and calls CompteElements. The OnCompteElements override then refreshes the
' status bar and calls MajAffiche, which updates the selected total, the create button and the
' earlier-years warning. _PrestationsAttente holds the current list and _OldPrestationsAttente the
' leftovers from earlier years, and both are set to Nothing together when a selector is empty. The
' context menu commands change the selection for one row and end with CompteElements so the
' counters stay in step.
Imports GallaTor.Extensions.StringExtensions
Imports GallaTor.UI.Core
Imports GallaTor.UI.Specialized
Imports GallaTor.Winforms.Krypton.Forms
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.UIWorkers
Imports GallaTor.Data
Imports GallaTor.Winforms.Core
Imports GallaTor.Winforms.Krypton.Controls
Imports Lordaren.InterServices.Objets
Imports ComponentFactory.Krypton.Toolkit

Namespace Forms.Compta
    ''' <summary>
    ''' Requires a non-null IEditionFactureUIWorker and passes it on to the request-creation and
    ''' lot-detail dialogs.
    ''' </summary>
    Public NotInheritable Class FactAFacturer : Inherits BaseForm

        ''' <summary>
        ''' Holds the pending items for the current year, organisation and type, sorted by service
        ''' label. It is Nothing when any selector is empty, which keeps the create button disabled.
        ''' </summary>
        Private _PrestationsAttente As AttenteFacturationCollection
        ''' <summary>
        ''' Holds the items still pending from earlier years, used only for the warning panel and
        ''' its detail dialog. Unlike _PrestationsAttente, it is loaded without the invoice type
        ''' filter.
        ''' </summary>
        Private _OldPrestationsAttente As AttenteFacturationCollection
        Private ReadOnly _FactureUIWorker As IEditionFactureUIWorker

        Public Sub New(ByVal factureUIWorker As IEditionFactureUIWorker)
            MyBase.New()

            'Cet appel est requis par le Concepteur Windows Form.
            InitializeComponent()

            ' Rejecting Nothing here keeps the dialogs opened later from receiving a missing
            ' worker.
            If factureUIWorker Is Nothing Then Throw New ArgumentNullException("factureUIWorker")
            _FactureUIWorker = factureUIWorker

        End Sub

        ''' <summary>
        ''' LoadPrestations does nothing until Me.Loaded is set, so the first real list load is
        ''' triggered here and not in the Load handler.
        ''' </summary>
        Private Sub FactAFacturer_FormLoaded(ByVal sender As Object, ByVal e As EventArgs) Handles Me.FormLoaded
            Me.LoadPrestations()
        End Sub

        ' 07/2011 : le chargement combo a été modifié. 
        ' Les combos ont des valeurs volontairement codées, utilisées ailleurs
        ' dans le prog. Ces valeurs sont identiques à ce qui est en table de réf.
        ' Il est nécessaire d'exclure la valeur "L", si la demande ajoute des données récurrentes.
        ' Si les données ne sont pas chargées, il est préférable de voir apparaitre un message
        ' d'erreur qu'une combo erronée.
        Private Sub For_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
            ' Years are filled before LoadCombos, which clears the type combo when no year is
            ' selected.
            Me.ctlAnnee.FillAnnees(2000)
            Me.LoadCombos()
        End Sub

#Region " Boutons de commandes "

        Private Sub Btn_CreerDemandeFact_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_CreerDemandeFact.Click
            ' Nothing means a selector was empty at the last load, so there is nothing to submit.
            If _PrestationsAttente Is Nothing Then Return

            Dim facturesSelected = _PrestationsAttente.FacturesSelected
            Dim typeFacture = DirectCast(Me.cmbTypeFacture.SelectedModel, RefFacturationDivers)

            ' A missing criterion or an empty selection ends the click silently, with no message.
            If facturesSelected.Count = 0 _
                  Or ctlAnnee.Annee Is Nothing _
                  Or ctlOrganisme.Organisme Is Nothing _
                  Or typeFacture Is Nothing _
                  Then Return

            ' Dans le cas de gestion de lots en JANVIER pour l'année N-1, les factures doivent être classées avec un mois décalé en DECEMBRE de l'annee d'edition (ie : classée à la suite de Novembre N-2, précédant janvier N-1).
            ' l'affichage du mois de l'année N, ou N-1, n'est pas utile à ce choix, puisque le mois Décembre N-2 sera utilisé pour la position
            Dim anneeDate = DateTime.Now
            ' mois holds a year object, not a month. For example, run in March it is the current
            ' year; run in January it is whatever year ctlAnnee shows.
            Dim mois = If(anneeDate.Month = 1,
                              ctlAnnee.Annee,
                              New GallaTor.Objets.References.Annee(DateTime.Now)
                              )

            CursorSetHourglass()

            ' Keys are the detenteur number for the Cheptel and CheptelOSVosgienne types and the
            ' tiers number otherwise. Several accounts sharing one detenteur therefore count as a
            ' single tiers.
            Dim nbFacturesParTiers As New Dictionary(Of String, Int32)              ' pour compteur nv tiers 
            For Each fact In facturesSelected
                ' Invoices with no tiers or tiers number are left out of the count, but they stay
                ' in the selection sent to the dialog.
                If fact.Tiers Is Nothing OrElse fact.Tiers.NumeroTiers Is Nothing Then
                    ' abs. tiers
                Else
                    Dim tiers = fact.Tiers.NumeroTiers
                    If tiers.TypeTiers = TypeTiersEnum.Cheptel Or tiers.TypeTiers = TypeTiersEnum.CheptelOSVosgienne Then
                        If Not nbFacturesParTiers.ContainsKey(tiers.NumeroDetenteur) Then nbFacturesParTiers.Add(tiers.NumeroDetenteur, 0)
                        nbFacturesParTiers(tiers.NumeroDetenteur) += 1
                    Else
                        If Not nbFacturesParTiers.ContainsKey(tiers.Numero) Then nbFacturesParTiers.Add(tiers.Numero, 0)
                        nbFacturesParTiers(tiers.Numero) += 1
                    End If
                End If
            Next

            ' nombre de tiers ayant plus d'une facture
            Dim nbTiersMultiFactures = nbFacturesParTiers.Where(Function(t) t.Value > 1).Count
            CursorSetDefaut()
            ' Example: tiers A with 3 selected invoices and tiers B with 1 gives nbTiersMultiFactures = 1, so
            ' the confirmation is asked; answering No leaves the selection untouched.
            If nbTiersMultiFactures > 0 Then
                If UserMessage.MessageQuestion(MessageQuestionType.Important, _
                                                     "Plusieurs factures pour le même tiers", _
                                                     "Dans votre sélection, il y a {0} tier(s) qui ont plus d'une facture." & Environment.NewLine & _
                                                     "Selon le type de facturation, il se peut que la comptabilité va regrouper ces factures sous un même titre." & _
                                                     Environment.NewLine & "Voulez-vous vraiment créer cette demande de facturation avec ces éléments ?",
                                                     nbTiersMultiFactures) = UserMessageResponse.No _
                    Then Return
            End If

            ' The dialog is modal, and the pending list is reloaded from its source after it
            ' closes, whatever the dialog did.
            Using df As New CreerDemFact(facturesSelected, typeFacture, ctlAnnee.Annee, mois, ctlOrganisme.Organisme, _FactureUIWorker)
                df.ShowDialog(InitialFormPosition.CenterOnParent, Me)
            End Using

            Me.LoadPrestations()
        End Sub

        Private Sub btn_DetailOldElements_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_DetailOldElements.Click
            ' Opens the leftover items for the selected year in a modal dialog; nothing is
            ' reloaded afterwards.
            Using doa As New DetailOldAFacturer(_OldPrestationsAttente, ctlAnnee.Annee)
                doa.ShowDialog(InitialFormPosition.CenterOnParent, Me)
            End Using
        End Sub

        Private Sub Btn_Fermer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_Fermer.Click
            Me.Close()
        End Sub

#End Region

#Region " Grille de données "

        Private Sub dGridPrestations_CellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles dGridPrestations.CellClick
            ' si clic sur une cellule de la colonne Select
            If e.ColumnIndex = -1 OrElse e.RowIndex < 0 Then Return
            If dGridPrestations.Columns(e.ColumnIndex).Name = "Col_SelectButton" Then
                Dim dtSelect = DirectCast(dGridPrestations.Rows(e.RowIndex).Cells(e.ColumnIndex), DataGridViewEnhancedButtonCell)
                ' CellFormatting hides this button when the service has no invoices, so no menu
                ' opens for such rows.
                If dtSelect.ButtonVisible = False Then Return
                ' The menu commands act on dBindPrestNbToFact.Current, which the click has moved
                ' to this row.
                Me.cmenuSelect.Show(dtSelect, ComponentFactory.Krypton.Toolkit.KryptonContextMenuPositionH.Right, ComponentFactory.Krypton.Toolkit.KryptonContextMenuPositionV.Bottom)
            End If
        End Sub

        Private Sub dGridPrestations_CellFormatting(ByVal sender As Object, ByVal e As DataGridViewCellFormattingEventArgs) Handles dGridPrestations.CellFormatting
            If e.ColumnIndex < 0 Or e.RowIndex < 0 Then Return
            Dim prest = CType(dGridPrestations.Rows(e.RowIndex).DataBoundItem, Facturation.Objets.AttenteFacturation)
            If prest Is Nothing Then Return

            Select Case dGridPrestations.Columns(e.ColumnIndex).Name
                ' The cell turns green when every invoice of the service is selected (none
                ' unselected) and salmon while some are still left out.
                Case "Col_NbFactures"
                    ' modif 02/2011
                    If prest.NombreFacturesUnselected = 0 Then
                        e.CellStyle.BackColor = Color.LightGreen
                        e.CellStyle.ForeColor = Color.DarkGreen
                        e.CellStyle.SelectionBackColor = Color.Green
                        e.CellStyle.SelectionForeColor = Color.White
                    Else
                        e.CellStyle.BackColor = Color.LightSalmon
                        e.CellStyle.ForeColor = Color.DarkRed
                        e.CellStyle.SelectionBackColor = Color.Salmon
                        e.CellStyle.SelectionForeColor = Color.White
                    End If

                Case "Col_SelectButton"
                    e.CellStyle.BackColor = Color.LightGray
                    e.CellStyle.SelectionBackColor = Color.Gray
                    ' Visibility is recomputed on each formatting pass, so it follows
                    ' NombreFactures after every rebinding.
                    CType(Me.dGridPrestations.Rows(e.RowIndex).Cells(e.ColumnIndex), DataGridViewEnhancedButtonCell).ButtonVisible = (prest.NombreFactures <> 0)
                    Return

                ' Colours here have the opposite meaning from Col_NbFactures: green when nothing
                ' is selected for the service, salmon once at least one invoice is selected.
                Case "Col_NbSelected"
                    If prest.NombreFacturesSelected = 0 Then
                        e.CellStyle.BackColor = Color.LightGreen
                        e.CellStyle.ForeColor = Color.DarkGreen
                        e.CellStyle.SelectionBackColor = Color.Green
                        e.CellStyle.SelectionForeColor = Color.White
                    Else
                        e.CellStyle.BackColor = Color.LightSalmon
                        e.CellStyle.ForeColor = Color.DarkRed
                        e.CellStyle.SelectionBackColor = Color.Salmon
                        e.CellStyle.SelectionForeColor = Color.White
                    End If

                Case Else
                    Return
            End Select
        End Sub

#End Region

#Region " Gestion de la barre de status "

        Protected Overrides Sub OnCompteElements(ByVal e As EventArgs)
            MyBase.OnCompteElements(e)
            ' Counts service rows, not invoices. For example, three services with ten invoices
            ' each show 3.
            StatusSetInfo(FormIcons.Information, "Nb de prestations : {0}", dBindPrestNbToFact.Count)
            ' Calling MajAffiche here means every CompteElements call, including those from the
            ' menu commands, refreshes the selected total and the create button.
            Me.MajAffiche()
        End Sub

#End Region

#Region " Gestion de la selection "

        Private Sub LoadCombos()

            ' Without a year no type can be offered. Clearing the combo makes LoadPrestations find
            ' no type and empty the list.
            If ctlAnnee.Annee Is Nothing Then
                cmbTypeFacture.Clear()
                Return
            End If

            ' modif annee : avant 2022, les valeurs "O", "F" et "P" sont proposées,
            ' à partir de 2022, seule la valeur "O" est proposée
            Dim la_listAttendu As List(Of String)
            If ctlAnnee.Annee < 2022 Then
                la_listAttendu = New List(Of String) From {"O", "F", "P"}
            Else
                la_listAttendu = New List(Of String) From {"O"}
            End If

            ' charge les données existantes dans la liste subset
            Dim cbic = New RefDiversComboItemCollection

            For Each ref In Facturation.Objets.RefFacturationDiversCollection.Load("FATYFA", la_listAttendu)
                cbic.Add(ref)
            Next

            cmbTypeFacture.Initialize(cbic)
        End Sub

        Private Sub LoadPrestations()

            ' Returns until the form reports Loaded, so selector events raised during setup do not
            ' query data.
            If Not Me.Loaded Then Return

            Dim typeFacture = DirectCast(Me.cmbTypeFacture.SelectedModel, RefFacturationDivers)

            ResetActions()

            If ctlAnnee.Annee Is Nothing _
                   Or ctlOrganisme.Organisme Is Nothing _
                   Or typeFacture Is Nothing Then
                _PrestationsAttente = Nothing
                _OldPrestationsAttente = Nothing
                GoTo LABELSuite
            End If

            _PrestationsAttente = Facturation.Objets.AttenteFacturationCollection.Load(ctlAnnee.Annee, typeFacture.ValRef, ctlOrganisme.Organisme, AddressOf HandleBaseFormEvents)
            ' The loaded collection is rewrapped in a new instance ordered by LibellePrestation,
            ' so the grid shows services alphabetically. Selection counts are then read from this
            ' new instance.
            _PrestationsAttente = Facturation.Objets.AttenteFacturationCollection.NewInstance(_PrestationsAttente.OrderBy(Function(att) att.LibellePrestation))

            ' Earlier-year leftovers are filtered by year and organisation only, whatever invoice
            ' type is chosen.
            _OldPrestationsAttente = Facturation.Objets.AttenteFacturationCollection.LoadOldElements(ctlAnnee.Annee, ctlOrganisme.Organisme, AddressOf HandleBaseFormEvents)

            ' si aucune attente : sera affiché un warning
            ' couplé aux fact de plus d'un an.

LABELSuite:
            ' Binding to the item type when there is no list keeps the grid columns defined while
            ' showing no rows.
            If _PrestationsAttente Is Nothing Then
                Me.dBindPrestNbToFact.DataSource = GetType(AttenteFacturation)
            Else
                Me.dBindPrestNbToFact.DataSource = _PrestationsAttente
            End If
            ' Passing False tells the bound grid to re-read all values without treating the schema
            ' as changed.
            Me.dBindPrestNbToFact.ResetBindings(False)

            Me.CompteElements()
        End Sub

        Private Sub MajAffiche()

            ' affichage du message si oldElements 
            Dim np = 0
            ' The panel is hidden both when the list is Nothing and when it is empty. For example,
            ' two older services with 4 and 1 invoices show 5 elements.
            If _OldPrestationsAttente Is Nothing OrElse _OldPrestationsAttente.Count = 0 Then
                pan_WarningOldElements.Visible = False
            Else
                np = _OldPrestationsAttente.Sum(Function(p) p.NombreFactures)
                lbl_WarnOldElements.Text = "Il subsiste {0} élément(s) à facturer sur des années antérieures à {1}.".ToFormatInvariant(np, Me.ctlAnnee.Annee.Notation4Chiffres)
                pan_WarningOldElements.Visible = True
            End If

            ' mise à jour des boutons
            If _PrestationsAttente Is Nothing Then
                Btn_CreerDemandeFact.Enabled = False
                txtFacturesSelected.Value = 0D
            Else
                ' The button needs at least one selected invoice across all services. With 0
                ' selected it stays disabled even when services are listed.
                Dim nb = _PrestationsAttente.NombreFacturesSelected
                txtFacturesSelected.Value = CDec(nb)
                Btn_CreerDemandeFact.Enabled = (nb > 0)
            End If
        End Sub

#End Region

#Region " Management du cursor "

        ' La gestion du curseur est déjà effectuée via le module BaseForm
        Protected Overrides Sub BeginExecQueryAction(ByVal e As BeginExecQueryEventArgs)
            ' The base call runs first so the cursor handling it performs still happens before the
            ' status text changes.
            MyBase.BeginExecQueryAction(e)
            StatusSetInfo(FormIcons.Loupe, "Recherche des factures à faire par prestation ...")
        End Sub

        Protected Overrides Sub BeginLoadDataAction(ByVal e As BeginLoadDataEventArgs)
            MyBase.BeginLoadDataAction(e)
            StatusSetInfo(FormIcons.Import, "Chargement des prestations ...")
        End Sub

#End Region

#Region " Events sur selecteur annee, organisme, type facture "

        Private Sub cmbTypeFacture_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbTypeFacture.ValueChanged
            Me.LoadPrestations()
        End Sub

        ''' <summary>
        ''' Moving between rows only refreshes the counters and the warning; it does not reload any
        ''' data.
        ''' </summary>
        Private Sub dBindPrestNbToFact_CurrentChanged(ByVal sender As Object, ByVal e As EventArgs) Handles dBindPrestNbToFact.CurrentChanged
            ' maj affichage des selects
            MajAffiche()
        End Sub

        ''' <summary>
        ''' The combo is reloaded first because the offered type codes depend on the year. The list
        ''' then reloads using the combo's new selection.
        ''' </summary>
        Private Sub ctlAnnee_AnneeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ctlAnnee.AnneeChanged
            Me.LoadCombos()
            Me.LoadPrestations()
        End Sub

        Private Sub ctlOrganisme_OrganismeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ctlOrganisme.OrganismeChanged
            Me.LoadPrestations()
        End Sub

#End Region

#Region " Sous menu textListBox "

        Private Sub comSelectAll_Execute(ByVal sender As Object, ByVal e As EventArgs) Handles comSelectAll.Execute
            Dim prest = DirectCast(Me.dBindPrestNbToFact.Current, AttenteFacturation)
            If prest Is Nothing Then Return

            ' Only the in-memory items change here; CompteElements then refreshes the status bar
            ' and counters through OnCompteElements.
            prest.FacturesSelectAll()
            CompteElements()
        End Sub

        Private Sub comSelectNone_Execute(ByVal sender As Object, ByVal e As EventArgs) Handles comSelectNone.Execute
            Dim prest = DirectCast(Me.dBindPrestNbToFact.Current, AttenteFacturation)
            If prest Is Nothing Then Return

            prest.FacturesSelectNone()
            Me.CompteElements()
        End Sub

        Private Sub comSelect_Execute(ByVal sender As Object, ByVal e As EventArgs) Handles comSelect.Execute
            Dim prest = DirectCast(Me.dBindPrestNbToFact.Current, AttenteFacturation)
            If prest Is Nothing Then Return
            ' A service without invoices has no detail to open, and its select button is hidden
            ' anyway.
            If prest.NombreFactures = 0 Then Return

            CursorSetHourglass()
            StatusSetInfo(FormIcons.Ouvrir, "Chargement et ouverture du détail des factures en cours ...")

            Dim lot As FactureCollection = Nothing
            ' Status and cursor are reset before ShowDialog so the wait indicators do not stay up
            ' while the modal dialog is open.
            Using dl1 As New DetailLot(prest, _FactureUIWorker)
                ResetAllStatusInfo()
                CursorSetDefaut()
                dl1.ShowDialog(InitialFormPosition.CenterOnParent, Me)
                ' Factures is read before the Using block disposes the dialog. If it is Nothing,
                ' the current selection is left unchanged.
                lot = dl1.Factures
            End Using

            If lot IsNot Nothing Then
                ' tableau Select(factures choisies) pour accès plus rapide
                Dim ld = lot.SelectedItems.ToDictionary(Function(f) f.IdFacture)

                ' Every invoice of the service is set from membership. Invoices unticked in the
                ' dialog therefore become unselected, not just newly ticked ones added.
                For Each f In prest.Factures
                    f.Selected = ld.ContainsKey(f.IdFacture)
                Next
            End If

            ' Rebinding repaints the count cells and the select-button visibility through
            ' CellFormatting.
            dBindPrestNbToFact.ResetBindings(False)

            CompteElements()
        End Sub

#End Region

        Private Sub comMettrePrelevement_Execute(ByVal sender As Object, ByVal e As EventArgs) Handles comMettrePrelevement.Execute
            Dim prest = DirectCast(Me.dBindPrestNbToFact.Current, AttenteFacturation)
            If prest Is Nothing Then Return

            Dim nbUpdates = 0
            Dim i = 0

            CursorSetHourglass()
            StatusSetInfo(FormIcons.Ouvrir, "Vérification et mise à jour des factures vis-à-vis du prélèvement automatique ...")
            ' Progress runs from 1 to NombreFactures, one step per invoice of the current service.
            ProgressBarInitialize(prest.NombreFactures)

            For Each fact In prest.Factures
                i += 1
                ProgressBarSetValue(i)

                ' nbUpdates counts the invoices for which DeterminerPrelevementAuto returns True;
                ' that total is what the message below reports.
                If fact.SpecializedEntity.DeterminerPrelevementAuto() Then nbUpdates += 1
            Next
            ResetAllStatusInfo()
            CursorSetDefaut()

            UserMessage.MessageInformation("Mise à niveau des factures", "Le traitement a modifié le type pour {0} factures.", nbUpdates)

            ' Reloading makes the grid reflect the changed invoices. CompteElements then runs once
            ' more after the reload.
            LoadPrestations()

            CompteElements()
        End Sub

    End Class
End Namespace
