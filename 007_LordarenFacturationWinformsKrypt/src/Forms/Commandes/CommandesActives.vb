' Shows the orders of one year in a bound grid and lets the user edit, create, delete,
' batch-print, group into a lot or list them. The category for each year comes from the dictionary
' given to the constructor, and the year control offers only its keys. Loading is held back until
' FormLoaded. Then LoadBons fills the category fields, the organisme and the templates for new
' orders, and LoadCommandes queries and binds the orders. Each action ends by reloading or
' recounting, and CompteElements refreshes the status line and enables the buttons from the
' current selection.
Imports GallaTor.Data
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports GallaTor.UI.Core
Imports GallaTor.Winforms.Core
Imports Lordaren.Facturation.Editions.Etats
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.UIWorkers
Imports Lordaren.Facturation.Winforms.Krypton.Forms.Editions
Imports ComponentFactory.Krypton.Toolkit
Imports System.ComponentModel

Namespace Forms.Commandes
Partial Public NotInheritable Class CommandesActives
   Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

   ''' <summary>
   ''' Bound order list. It is Nothing when no year is chosen and is replaced by a new collection on
   ''' every LoadCommandes.
   ''' </summary>
   Private _Commandes As CommandeCollection
   ''' <summary>
   ''' Templates for new orders of the current category and year. They feed dBindNewCde and the
   ''' new-order combo.
   ''' </summary>
   Private _ListeBons As ModeleCommande.BonCommandeCollection
   ''' <summary>
   ''' Year-to-category map, always indexed with ctlAnnee.Annee.
   ''' </summary>
   Private _Categories As CommandeActivesInitDictionary
   ''' <summary>
   ''' While True, LoadBons and LoadCommandes return at once. FormLoaded clears it.
   ''' </summary>
   Private _BSuspendDataLoading As Boolean
   ''' <summary>
   ''' Handed to every MajCommande dialog this form opens.
   ''' </summary>
   Private ReadOnly _FactureUIWorker As IEditionFactureUIWorker

   ''' <summary>
   ''' Maps every year returned by Annee.GetAnnees(2000, current year + 1) to the same category.
   ''' </summary>
   Public Sub New(ByVal cat As CategoriePrestation, ByVal factureUIWorker As IEditionFactureUIWorker)
      MyBase.New()
      InitializeComponent()
      ' Set before the year control is filled, so any AnneeChanged raised meanwhile cannot query
      ' before the form is shown.
      _BSuspendDataLoading = True

      ' The checks run after InitializeComponent, so a null argument throws after the controls are
      ' built.
      If cat Is Nothing Then Throw New ArgumentNullException("cat")
      If factureUIWorker Is Nothing Then Throw New ArgumentNullException("factureUIWorker")

      _FactureUIWorker = factureUIWorker
      Dim p As New CommandeActivesInitDictionary
      For Each a As Annee In Annee.GetAnnees(2000, Date.Now.Year + 1)
         p.Add(a, cat)
      Next
      InitializeValues(p)
   End Sub

   ''' <summary>
   ''' Takes a ready-made dictionary whose keys become the years offered.
   ''' </summary>
   Public Sub New(ByVal [params] As CommandeActivesInitDictionary, ByVal factureUIWorker As IEditionFactureUIWorker)
      MyBase.New()
      InitializeComponent()

      If [params] Is Nothing Then Throw New ArgumentNullException("params")
      If factureUIWorker Is Nothing Then Throw New ArgumentNullException("factureUIWorker")
      _FactureUIWorker = factureUIWorker
      InitializeValues([params])
   End Sub


#Region "Form lifecycle"
   ''' <summary>
   ''' LoadBons must run first: LoadCommandes exits when ctlOrganisme.Organisme is Nothing, and
   ''' LoadBons sets it from the category.
   ''' </summary>
   Private Sub For_FormLoaded(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.FormLoaded
      Me.Cursor = Cursors.Default
      _BSuspendDataLoading = False
      Me.LoadBons()
      Me.LoadCommandes()
   End Sub
#End Region


#Region "Control Events"
   ''' <summary>
   ''' The check boxes and department are read only by LoadCommandes, so filter changes apply on
   ''' this click or on a year change.
   ''' </summary>
   Private Sub btnFiltrer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFiltrer.Click
      Me.LoadCommandes()
   End Sub

   Private Sub Btn_Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Fermer.Click
      Me.Close()
   End Sub

   ''' <summary>
   ''' Creates an order from the template currently selected in dBindNewCde. The update handler is
   ''' attached only while the dialog is open, so a disposed dialog cannot call back.
   ''' </summary>
   Private Sub Btn_New_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_New.Click
      Dim b As ModeleCommande.BonCommande = Me.dBindNewCde.Current
      If b Is Nothing Then Exit Sub
      Using m As New MajCommande(b, _FactureUIWorker)
         AddHandler m.CommandeUpdated, AddressOf Me.CommandeUpdated
         m.ShowDialog(InitialFormPosition.CenterOnOwner, Me)
         RemoveHandler m.CommandeUpdated, AddressOf Me.CommandeUpdated
      End Using
   End Sub

   Private Sub Btn_SupprimerCde_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_SupprimerCde.Click
      If _Commandes IsNot Nothing Then
         ' Any answer other than No goes ahead with the deletion.
         If UserMessage.MessageQuestion(MessageQuestionType.YesNo, "Demande de confirmation", _
                                          "Vous êtes sur le point de supprimer les {0} commandes sélectionnées." & Environment.NewLine & _
                                          "Voulez-vous réellement supprimer ces commandes ?", _Commandes.NombreTotalSelectionne) _
                                          <> UserMessageResponse.No Then
            Me.CursorSetHourglass()
            ' i indexes _Commandes while c counts visited orders for the progress bar, which was
            ' sized to the starting count.
            Dim i As Integer = 0
            Dim c As Integer = 0
            Me.StatusSetInfo(FormIcons.Processing, "Début du traitement ...")
            Me.ProgressBarInitialize(_Commandes.Count)

            dBindCommandes.MoveFirst()
            ' i advances only when an order stays. After RemoveAt the next order moves into slot
            ' i. Example: three orders where only the first is deleted. Pass 1 removes it with i =
            ' 0 and c = 1, passes 2 and 3 advance i, and c ends at 3, the starting count.
            While i < _Commandes.Count
               c += 1
               Me.StatusSetInfo(FormIcons.Processing, "Traitement de la commande {0} ...", _Commandes.Item(i).LibelleNumeroCommandeComplet)
               Me.ProgressBarSetValue(c)
               ' Unselected or validated orders are skipped. An order whose save fails stays in
               ' the list and the loop moves past it.
               If _Commandes.Item(i).Selected And Not _Commandes.Item(i).CommandeValidee Then
                  _Commandes.Item(i).Delete()
                  If _Commandes.Item(i).SaveToDatabase Then
                     _Commandes.RemoveAt(i)
                  Else
                     i += 1
                  End If
               Else
                  i += 1
               End If
            End While
            Me.ProgressBarReset()

            Me.StatusSetInfo(FormIcons.Import, "Rechargement des commandes/prestations en cours ...")
            ' The list is rebuilt from the database whatever happened in the loop.
            Me.LoadCommandes()
            Me.StatusClearInfo()
            Me.CursorSetDefaut()
         End If
      End If
   End Sub

   Private Sub Btn_EditComFabr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_EditComFabr.Click
      If ctlAnnee.Annee Is Nothing OrElse _
          ctlOrganisme.Organisme Is Nothing OrElse _
          _Commandes Is Nothing Then Exit Sub

      UserMessage.MessageInformation("ATTENTION", "Seuls les bons de commande fabricant non encore imprimées seront édités.")

      ' pb is the batch being filled. Consecutive orders sharing a template UniqueId go into one
      ' print run. A selection ordered A, B, A gives three runs, because pb switches to B and then
      ' back to A.
      Dim pb As ModeleCommande.PublipostageBonCommande = Nothing
      Dim p As ModeleCommande.PublipostageBonCommande
      For Each c As Commande In _Commandes.SelectedItems
         ' TryCast yields Nothing when the template is not a publipostage template. Such orders,
         ' and those that cannot be edited, are deselected.
         p = TryCast(c.ModeleBonCommande, ModeleCommande.PublipostageBonCommande)

         If c.CanEditBonCommandeFabricant And Not p Is Nothing Then
            If pb Is Nothing OrElse pb.UniqueId <> p.UniqueId Then
               ' The pending batch is printed and reset before switching templates.
               If pb IsNot Nothing Then
                  pb.Print()
                  DisconnectBaseFormEvents(pb.Publipostage)
                  pb.ResetPublipostage()
               End If

               pb = p
               ' The batch is loaded from its first order, and that same order is then added at
               ' the AjouterElement call below.
               pb.LoadPublipostageBonFabricant(c)
               ' Returns before LoadCommandes, so the list is not refreshed in that case.
               If pb.Publipostage Is Nothing Then Exit Sub
               ConnectBaseFormEvents(pb.Publipostage)
            End If
            pb.AjouterElement(c)
         Else
            c.Selected = False
         End If
      Next
      ' Prints the last batch, which the loop never flushes.
      If pb IsNot Nothing AndAlso pb.Publipostage IsNot Nothing Then
         pb.Print()
         DisconnectBaseFormEvents(pb.Publipostage)
         pb.ResetPublipostage()
      End If
      LoadCommandes()
   End Sub

   ''' <summary>
   ''' Same grouping as the manufacturer print, but keyed on each order's invoice. Orders without a
   ''' Facture are passed over and stay selected.
   ''' </summary>
   Private Sub Btn_EditAllRecu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_EditAllRecu.Click
      If ctlAnnee.Annee Is Nothing OrElse _
          ctlOrganisme.Organisme Is Nothing OrElse _
          _Commandes Is Nothing Then Exit Sub

      UserMessage.MessageInformation("ATTENTION", "Seuls les reçus des commandes payées et non encore imprimées seront édités.")

      Dim pb As ModeleCommande.PublipostageBonCommande = Nothing
      Dim p As ModeleCommande.PublipostageBonCommande
      For Each c As Commande In _Commandes.SelectedItems
         p = TryCast(c.ModeleBonCommande, ModeleCommande.PublipostageBonCommande)
         If c.Facture IsNot Nothing Then
            If c.CanEditRecu And Not p Is Nothing Then
               If pb Is Nothing OrElse pb.UniqueId <> p.UniqueId Then
                  If pb IsNot Nothing Then
                     pb.Print()
                     DisconnectBaseFormEvents(pb.Publipostage)
                     pb.ResetPublipostage()
                  End If

                  pb = p
                  ' The batch is loaded from the invoice of its first order rather than from the
                  ' order itself.
                  pb.LoadPublipostageRecu(c.Facture)
                  If pb.Publipostage Is Nothing Then Exit Sub
                  ConnectBaseFormEvents(pb.Publipostage)
               End If
               pb.AjouterElement(c.Facture)
            Else
               c.Selected = False
            End If
         End If
      Next
      If pb IsNot Nothing AndAlso pb.Publipostage IsNot Nothing Then
         pb.Print()
         DisconnectBaseFormEvents(pb.Publipostage)
         pb.ResetPublipostage()
      End If
      LoadCommandes()
   End Sub

   ''' <summary>
   ''' Copies the selected orders into a new collection and passes them, with the year's category,
   ''' to the lot dialog. The list is reloaded afterwards.
   ''' </summary>
   Private Sub Btn_CreerLot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_CreerLot.Click
      Dim s As CommandeCollection
      If ctlAnnee.Annee Is Nothing OrElse ctlOrganisme.Organisme Is Nothing OrElse _Categories Is Nothing Then Exit Sub
      s = CommandeCollection.NewInstance
      For Each c As Commande In _Commandes.SelectedItems
         s.Add(c)
      Next
      Using f As New CreerLotCde(ctlOrganisme.Organisme, _Categories(ctlAnnee.Annee), ctlAnnee.Annee, s)
         f.ShowDialog(InitialFormPosition.CenterOnOwner, Me)
      End Using
      Me.LoadCommandes()
   End Sub

   ''' <summary>
   ''' Every loaded order is used, not only the selected ones. Each is reloaded and its totals
   ''' recalculated before being added to the lot that is printed.
   ''' </summary>
   Private Sub Btn_PrintListe_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_PrintListe.Click
      If ctlAnnee.Annee Is Nothing OrElse ctlOrganisme.Organisme Is Nothing OrElse _Categories Is Nothing Then Exit Sub

      Dim c As New LotCde
      For Each a As Commande In _Commandes
         a.Reload()
         a.RecalculTotaux()
         c.Commandes.Add(a)
      Next

      c.CategorieLot = _Categories(ctlAnnee.Annee)
      c.Annee = ctlAnnee.Annee
      c.Organisme = ctlOrganisme.Organisme

      Using f As New PrintEtatLotCommandes(c, "Facturation - Commandes - Impression des commandes en cours", TriListe.NumTiers)
         f.ShowDialog(InitialFormPosition.CenterOnOwner, Me)
      End Using
   End Sub

   Private Sub dGrid_Commandes_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles dGrid_Commandes.DoubleClick
      Dim cde As Commande = DirectCast(Me.dBindCommandes.Current, Commande)
      If cde Is Nothing Then Exit Sub
      ' The dialog gets a copy, so the bound order changes only when CommandeUpdated reloads it.
      Using m As New MajCommande(cde.Copy, _FactureUIWorker)
         AddHandler m.CommandeUpdated, AddressOf Me.CommandeUpdated
         m.ShowDialog(InitialFormPosition.CenterOnOwner, Me)
         RemoveHandler m.CommandeUpdated, AddressOf Me.CommandeUpdated
      End Using
   End Sub

   ''' <summary>
   ''' Commits a check-box edit at once, so Selected, the counters and the buttons update without
   ''' leaving the cell.
   ''' </summary>
   Private Sub dGrid_Commandes_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dGrid_Commandes.CurrentCellDirtyStateChanged
      If TypeOf DirectCast(sender, GallaTor.Winforms.Krypton.Controls.DataGridView).CurrentCell Is DataGridViewCheckBoxCell Then
         Me.dGrid_Commandes.CommitEdit(DataGridViewDataErrorContexts.Commit)
         Me.CompteElements()
         dBindCommandes.ResetCurrentItem()
      End If
   End Sub

   Private Sub dGrid_Commandes_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles dGrid_Commandes.DataError
      ' Only display-time errors are swallowed. Other contexts keep the grid's default handling.
      If e.Context = DataGridViewDataErrorContexts.Display Then e.Cancel = True
   End Sub

   ''' <summary>
   ''' Greys and centres a cell when its value does not apply to the order. For example, the
   ''' receipt-date cell is greyed unless TypeFacture is "R". Columns outside the list keep their
   ''' style.
   ''' </summary>
   Private Sub dGrid_Commandes_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles dGrid_Commandes.CellFormatting
      If e.ColumnIndex >= 0 And e.RowIndex >= 0 Then
         Dim c As Commande = CType(Me.dGrid_Commandes.Rows(e.RowIndex).DataBoundItem, Commande)
         If c IsNot Nothing Then
            ' Built from e.CellStyle, so ApplyStyle keeps the existing font and format and
            ' overrides only colours and alignment.
            Dim st As DataGridViewCellStyle = New DataGridViewCellStyle(e.CellStyle)
            st.BackColor = Color.FromArgb(200, 200, 200)
            st.SelectionBackColor = Color.FromArgb(200, 200, 200)
            st.ForeColor = Color.Black
            st.SelectionForeColor = Color.Black
            st.Alignment = DataGridViewContentAlignment.MiddleCenter
            Select Case Me.dGrid_Commandes.Columns(e.ColumnIndex).Name
               Case "Col_DateEditionRecu"
                  If c.TypeFacture = "R" Then Exit Sub
               Case "Col_DateEditBcFabricant"
                  If Not String.IsNullOrEmpty(c.CodeFabricant) Then Exit Sub
               Case "Col_NbCarnets"
                  If c.CanHaveCarnets Then Exit Sub
               Case "Col_NbFeuillets"
                  If c.CanHaveFeuillets Then Exit Sub
               Case "Col_LibelleAvecBouclesR97OC"
                  If c.CanHaveBouclesR97OC Then Exit Sub
               Case Else
                  Exit Sub
            End Select
            e.CellStyle.ApplyStyle(st)
         End If
      End If
   End Sub

   ''' <summary>
   ''' Raised by MajCommande. Whatever the action, the selection is cleared and the counters are
   ''' refreshed.
   ''' </summary>
   Private Sub CommandeUpdated(ByVal sender As Object, ByVal e As CommandeUpdatedEventArgs)
      If _Commandes Is Nothing OrElse e.CurrentCommande Is Nothing Then Exit Sub
      ' The index is only used by Update. An Add appends a reloaded order, and Suppression, Delete and
      ' Abandon change nothing in the list.
      Dim i As Integer = _Commandes.FindObjectIndexByGuid(e.CurrentCommande.ObjectId)
      Select Case e.Action
         Case ActionRealiseSurObjet.Add
            ' Appends a reloaded copy of the order, not the dialog's own instance.
            Dim c As Commande = e.CurrentCommande.Copy
            c.Reload()
            _Commandes.Add(c)
         Case ActionRealiseSurObjet.Update
            If i = -1 Then Exit Sub
            _Commandes.Item(i).Reload()
         Case ActionRealiseSurObjet.Suppression
         Case ActionRealiseSurObjet.Delete
         Case ActionRealiseSurObjet.Abandon
      End Select
      _Commandes.SelectNone()
      Me.CompteElements()
   End Sub

   Private Sub MultiSel_Liste_SelectAll(ByVal sender As Object, ByVal e As System.EventArgs) Handles MultiSel_Liste.SelectAll
      ' Selects every order, then recounts so the status line and buttons follow.
      _Commandes.SelectAll()
      Me.CompteElements()
   End Sub

   Private Sub MultiSel_Liste_SelectNone(ByVal sender As Object, ByVal e As System.EventArgs) Handles MultiSel_Liste.SelectNone
      _Commandes.SelectNone()
      Me.CompteElements()
   End Sub
#End Region

#Region "Load Data"
   ''' <summary>
   ''' Fills the year control from the dictionary keys and keeps the dictionary for category
   ''' lookups.
   ''' </summary>
   Private Sub InitializeValues(ByVal [params] As CommandeActivesInitDictionary)
      If [params] Is Nothing Then Throw New ArgumentNullException("params")
      Me.ctlAnnee.FillAnnees(AnneeCollection.NewInstance([params].Keys))

      _Categories = [params]
   End Sub

   ''' <summary>
   ''' Shows the totals in the status line, sizes the multi-select control and enables each action
   ''' from the state of the selection.
   ''' </summary>
   Protected Overrides Sub OnCompteElements(ByVal e As System.EventArgs)
      MyBase.OnCompteElements(e)
      ' With no rows, _Commandes is not read, since it may be Nothing when the source is only the
      ' type.
      If Me.dBindCommandes.Count = 0 Then
         Me.StatusSetInfo(FormIcons.Information, "Nb commandes : {0} - Nb commandes sélectionnées : {1}", 0, 0)
      Else
         Me.StatusSetInfo(FormIcons.Information, "Nb commandes : {0} - Nb commandes sélectionnées : {1}", _
                                                      Me.dBindCommandes.Count, _
                                                      _Commandes.NombreTotalSelectionne)
      End If
      Me.MultiSel_Liste.LinkedElementsCount = Me.dBindCommandes.Count

      ' With no list loaded, every action button is disabled.
      If _Commandes Is Nothing Then
         Me.Btn_SupprimerCde.Enabled = False
         Me.Btn_EditAllRecu.Enabled = False
         Me.Btn_EditComFabr.Enabled = False
         Me.Btn_CreerLot.Enabled = False
         Me.Btn_PrintListe.Enabled = False
      Else
         Me.Btn_SupprimerCde.Enabled = _Commandes.SelectedItemsCanBeDeleted
         Me.Btn_EditAllRecu.Enabled = _Commandes.SelectedItemsCanEditRecu
         Me.Btn_EditComFabr.Enabled = _Commandes.SelectedItemsCanEditBonCommandeFabricant
         Me.Btn_CreerLot.Enabled = (_Commandes.NombreTotalSelectionne > 0)
         Me.Btn_PrintListe.Enabled = _Commandes.Count > 0
      End If

      Me.CursorSetDefaut()
   End Sub

   Private Sub LoadBons()
      If _BSuspendDataLoading Then Exit Sub

      ' No year or no dictionary gives no category, which clears the category fields, organisme
      ' and departments.
      Dim c As CategoriePrestation = If(ctlAnnee.Annee IsNot Nothing And _Categories IsNot Nothing, _Categories(ctlAnnee.Annee), Nothing)
      If c Is Nothing Then
         Me.Txt_IdCategorie.Text = String.Empty
         Me.Txt_LibCategorie.Text = String.Empty
         ctlOrganisme.Organisme = Nothing
         cmbDepartement.Clear()
      Else
         Me.Txt_IdCategorie.Text = c.IdCategorie
         Me.Txt_LibCategorie.Text = c.LibelleCategorie
         Me.ctlOrganisme.Organisme = c.Organisme
         cmbDepartement.InitializeFromOrganisme(c.Organisme)
      End If

      Dim catalogue As ModeleCommande.CatalogueBonCommande = ModeleCommande.CatalogueBonCommande.NewInstance
      ' Without a category or year, an empty collection is bound, which disables the combo and the
      ' New button below.
      _ListeBons = If(c Is Nothing Or ctlAnnee.Annee Is Nothing, ModeleCommande.BonCommandeCollection.NewInstance, catalogue.GetBons(c, ctlAnnee.Annee))
      Me.dBindNewCde.DataSource = _ListeBons

      Me.Combo_NewCde.Enabled = dBindNewCde.Count > 0
      Me.Btn_New.Enabled = dBindNewCde.Count > 0
   End Sub

   ''' <summary>
   ''' Runs only after the form is loaded. It needs the organisme that LoadBons sets.
   ''' </summary>
   Private Sub LoadCommandes()
      If _BSuspendDataLoading Then Exit Sub
      ' Without an organisme the method returns early and the previously bound list stays.
      If ctlOrganisme.Organisme Is Nothing OrElse _Categories Is Nothing Then
         Exit Sub
      ElseIf ctlAnnee.Annee Is Nothing Then
         _Commandes = Nothing
      Else
         Me.ResetActions()

         ' The check boxes and the department act as query filters.
         Dim p As CommandeCollection = CommandeCollection.LoadEncoursForLotCde(ctlOrganisme.Organisme, ctlAnnee.Annee, _Categories(ctlAnnee.Annee), ckFacture.Checked, ckRecu.Checked, ckPrelevement.Checked, True, ckBellemex.Checked, cmbDepartement.Departement, True, AddressOf Me.HandleBaseFormEvents)

         ' The query result is copied into a fresh collection, and all selections are cleared.
         _Commandes = CommandeCollection.NewInstance
         _Commandes.Fill(True, p)
         _Commandes.DeleteOnListRemove = False
         _Commandes.SelectNone()
      End If
      If _Commandes Is Nothing Then
         ' Binding to the type keeps the grid columns while showing no rows.
         dBindCommandes.DataSource = GetType(Commande)
      Else
         dBindCommandes.DataSource = _Commandes
      End If
      dBindCommandes.ResetBindings(False)
      Me.CompteElements()
   End Sub

   Protected Overrides Sub BeginExecQueryAction(ByVal e As BeginExecQueryEventArgs)
      MyBase.BeginExecQueryAction(e)
      ' Status shown while the query phase of the load runs.
      Me.StatusSetInfo(FormIcons.Loupe, "Recherche des commandes ...")
   End Sub

   Protected Overrides Sub BeginLoadDataAction(ByVal e As BeginLoadDataEventArgs)
      MyBase.BeginLoadDataAction(e)
      ' Status shown while the loaded rows are being read.
      Me.StatusSetInfo(FormIcons.Import, "Chargement des commandes ...")
   End Sub

   Private Sub CtlAnnee_AnneeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ctlAnnee.AnneeChanged
      ' Same order as in FormLoaded: the category and organisme for the new year are set before
      ' its orders are queried.
      Me.LoadBons()
      Me.LoadCommandes()
   End Sub
#End Region

End Class
End Namespace
