' Lists the fee records (cotisations) of one species, year, organisme and fee type that match the
' one checked criterion, and lets the user correct them one by one. Changing the year, organisme
' or species reloads the fee types through LoadTypeCotisation. That method fills cmbTypeCotisation
' and calls MajAffiche, which decides which criteria, columns and the search button can be used. A
' search loads _CotExtraites into dBindCotisations and rebuilds the grid's context menu. The menu
' commands and the MajCotisation dialog then edit the current record, save it, refresh its row and
' re-evaluate which commands are enabled.
Imports Lordaren.Facturation.Objets
Imports GallaTor.Winforms.Krypton.Forms
Imports GallaTor.UI.Core
Imports ComponentFactory.Krypton.Toolkit
Imports GallaTor.Winforms.Core
Imports GallaTor.Data
Imports Lordaren.InterServices.Objets
Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.Elevage.Objets.Gds
Imports Lordaren.Elevage.Objets.Statistiques
Imports Lordaren.Facturation.UIWorkers
Imports GallaTor.UI.Specialized
Imports GallaTor.Objets.Core
Imports GallaTor.Extensions

Namespace Facturation.Winforms.Krypton.Forms.GestionCotisation
Public NotInheritable Class VerifCotisationEffBovin
  Inherits BaseForm

#Region " Constructors "

#Region " InitForm "

  ''' <summary>
  ''' The worker is required and is handed to every MajCotisation dialog opened by a double-click;
  ''' passing Nothing throws ArgumentNullException.
  ''' </summary>
  Public Sub New(ByVal factureUIWorker As IEditionFactureUIWorker)
    MyBase.New()

    'Cet appel est requis par le Concepteur Windows Form.
    InitializeComponent()

    'Ajouter du code d'initialisation après l'appel à InitializeComponent()
    If (factureUIWorker Is Nothing) Then
      Throw New ArgumentNullException("factureUIWorker")
    End If

    _FactureUIWorker = factureUIWorker
    _IsDataLoading = False

  End Sub

#End Region ' InitForm

#End Region ' Constructors

#Region " Champs "

#Region " Données "

  ''' <summary>
  ''' Holds the last collection loaded by a search; it stays Nothing until the first search, and
  ''' while it is Nothing the dialog's update event is ignored.
  ''' </summary>
  Private _CotExtraites As CotisationBovineForVerifCollection
  Private ReadOnly _FactureUIWorker As IEditionFactureUIWorker
  ''' <summary>
  ''' True only while LoadFacturesExtraites swaps the binding source, so that CurrentChanged does
  ''' not refresh the menu commands against a transient or empty current item.
  ''' </summary>
  Private _IsDataLoading As Boolean 'Flag pour savoir ci on est en train de faire du chargement de données.

#End Region ' Données 

#End Region ' Champs

#Region " Méthodes "

#Region " Méthodes chargement du Formulaire "

  ''' <summary>
  ''' LoadTypeCotisation clears the type combo when the year, organisme or species is still missing,
  ''' so calling it here is harmless if one of them is not yet set.
  ''' </summary>
  Private Sub For_FormLoaded(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.FormLoaded
    Me.LoadTypeCotisation()
  End Sub


  Private Sub For_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
    Me.ctlAnnee.FillAnnees(2004)
    cmbEspece.Initialize(EspecesBovines())
  End Sub

  ''' <summary>The species whose fees count cattle: bovine and mixed.</summary>
  Friend Shared Function EspecesBovines() As RefDiversComboItemCollection
    Dim especeDictValues = Lordaren.Facturation.Objets.DictionarySpecialized.CotisationEspeceDictionary.NewInstance.Values
    Dim especeCollection As New RefDiversComboItemCollection
    ' Keeps only the references whose ValRef is "BO" or "MI", in the order of the dictionary-built
    ' collection. If neither is found, the species combo is empty and LoadTypeCotisation can only
    ' clear the type combo.
    For Each especeRef As Lordaren.Facturation.Objets.RefFacturationDivers In Lordaren.Facturation.Objets.RefFacturationDiversCollection.NewInstance(especeDictValues)
      Select Case especeRef.ValRef
        Case "BO", "MI"
          especeCollection.Add(especeRef)
      End Select
    Next
    Return especeCollection
  End Function

#End Region ' Méthodes chargement du Formulaire 

#Region " Evènements "

#Region " Evènements drop down "

  ''' <summary>
  ''' Opens the edit dialog modally for the current row only when that row is a
  ''' CotisationBovineForVerif. The update handler is attached just for the dialog's lifetime and
  ''' detached before disposal, so the disposed dialog keeps no link back to this form.
  ''' </summary>
  Private Sub dGridCotisations_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles dGridCotisations.DoubleClick
    Me.CursorSetHourglass()
    Dim SelectedCotisation As CotisationBovineForVerif = TryCast(dBindCotisations.Current, CotisationBovineForVerif)
    If (SelectedCotisation IsNot Nothing) Then
      Using FormMajCotisation As New MajCotisation(SelectedCotisation, _FactureUIWorker)
        AddHandler FormMajCotisation.CotisationUpdated, AddressOf Me.MajCotisation_CotisationUpdated
        FormMajCotisation.ShowDialog(GallaTor.Winforms.Core.InitialFormPosition.CenterOnParentForm, Me)

        RemoveHandler FormMajCotisation.CotisationUpdated, AddressOf Me.MajCotisation_CotisationUpdated
      End Using
    End If
    Me.CursorSetDefaut()
  End Sub

  Private Sub Btn_Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Fermer.Click
    Me.Close()
  End Sub

  ''' <summary>
  ''' The context menu is rebuilt after each search because its sections depend on which criterion
  ''' radio is checked at that moment.
  ''' </summary>
  Private Sub Btn_Rechercher_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Rechercher.Click
    Me.CursorSetHourglass()
    Me.LoadFacturesExtraites()
    Me.ResetMenuContextuel()
    Me.CursorSetDefaut()
  End Sub

#Region " Ménu contextuel "

  Private Sub cdAnnuleCotis_Execute(ByVal sender As Object, ByVal e As System.EventArgs) Handles cdAnnuleCotis.Execute
    Me.ToggleAnnulationCotis(True)
  End Sub

  Private Sub cdOteAnnulationCotis_Execute(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cdOteAnnulationCotis.Execute
    Me.ToggleAnnulationCotis(False)
  End Sub

  ''' <summary>
  ''' Does nothing when the record is already in the requested state. Cancelling stamps the current
  ''' time and a fixed motif, and uncancelling resets the date to DateTime.MinValue and clears the
  ''' motif. The row and the commands are refreshed only after a successful save; on a failed save
  ''' the changed fields are not reverted here.
  ''' </summary>
  Private Sub ToggleAnnulationCotis(ByVal bAnnule As Boolean)
    If (Me.SelectedCotisation IsNot Nothing) Then
      Dim EditCotisation As Cotisation = Me.SelectedCotisation

      If (EditCotisation.FactureAnnule <> bAnnule) Then
        If (bAnnule) Then 'On Annule
          EditCotisation.FactureAnnule = True
          EditCotisation.FactureDateAnnulation = DateTime.Now
          EditCotisation.FactureMotifAnnulation = "Plus de bovins."
        Else 'On désannule
          EditCotisation.FactureAnnule = False
          EditCotisation.FactureDateAnnulation = DateTime.MinValue
          EditCotisation.FactureMotifAnnulation = String.Empty
        End If

        If (EditCotisation.SaveToDatabase) Then
          dBindCotisations.ResetCurrentItem()
          Me.MajMenuContextuel()
        End If
      End If
    End If
  End Sub

  Private Sub cdRemise_Execute(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cdRemise.Execute
    Me.ToggleRemiseNotifElec(True)
  End Sub

  Private Sub cdNoRemise_Execute(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cdNoRemise.Execute
    Me.ToggleRemiseNotifElec(False)
  End Sub

  ''' <summary>
  ''' Same pattern as ToggleAnnulationCotis: it is a no-op when the flag already matches, and the
  ''' row and commands refresh only if SaveToDatabase returns True.
  ''' </summary>
  Private Sub ToggleRemiseNotifElec(ByVal bRemise As Boolean)
    If (Me.SelectedCotisation IsNot Nothing) Then
      Dim EditCotisation As Cotisation = Me.SelectedCotisation

      If (EditCotisation.AvecRemiseNotifElectronique <> bRemise) Then
        EditCotisation.AvecRemiseNotifElectronique = bRemise
        If (EditCotisation.SaveToDatabase) Then
          dBindCotisations.ResetCurrentItem()
          Me.MajMenuContextuel()
        End If
      End If
    End If
  End Sub

  Private Sub cdRetirerEltsBovins_Execute(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cdRetirerEltsBovins.Execute
    Me.ToggleEltsBovins(True)
  End Sub

  Private Sub cdRemettreEltsBovins_Execute(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cdRemettreEltsBovins.Execute
    Me.ToggleEltsBovins(False)
  End Sub

  ''' <summary>
  ''' Removing returns early when the record has no cattle elements; restoring has no such guard.
  ''' Each organisme flag is tested separately, so a record whose organisme is both EstEde and
  ''' EstGds gets both sets of changes.
  ''' </summary>
  Private Sub ToggleEltsBovins(ByVal bRetirer As Boolean)
    If (Me.SelectedCotisation IsNot Nothing) Then
      Dim EditCotisation As Cotisation = Me.SelectedCotisation
      If ((Not EditCotisation.EspeceRegroupementHasBovins) And bRetirer) Then Return

      Dim typeCot As TypeCotisation = EditCotisation.TypeCotisation
      Dim org As Organisme = EditCotisation.Organisme
      If (bRetirer) Then
        ' Removing zeroes the count. EstEde clears its count flag, its forfait and both Ube
        ' values; EstGds clears its count flag, every Asda part flag and its own forfait.
        EditCotisation.NombreBovins = 0D
        If (org.EstEde) Then EditCotisation.AvecNombreBovins = False
        If (org.EstGds) Then
          EditCotisation.AvecNombreBovins = False
          EditCotisation.AvecPartAsda = False
          EditCotisation.AvecPartAsdaVerte = False
          EditCotisation.AvecPartAsdaJaune = False
          EditCotisation.AvecPartAsdaVerteJaune = False
        End If

        If (org.EstEde) Then EditCotisation.AvecForfaitElevageBovin = False
        If (org.EstGds) Then EditCotisation.AvecForfaitElevageBovinGds = False

        If (org.EstEde) Then
          EditCotisation.UbeVache = 0D
          EditCotisation.UbeAutreBovins = 0D
        End If
      Else
        ' Restoring reads the "TBE003" indicator for the tiers and period. When no indicator
        ' exists, only the count is set to zero and every flag is left as it was.
        Dim Suivi As SuiviApca = SuiviApca.Load(New IdentifiantCheptel(EditCotisation.NumeroTiers), EditCotisation.PeriodeSuiviApca, "TBE003")
        If (Suivi IsNot Nothing) Then
          ' With NombreBovinsArrondi the value is rounded to whole animals, for example 12.4 is
          ' stored as 12; otherwise the decimal value is kept as is.
          EditCotisation.NombreBovins = If(typeCot.NombreBovinsArrondi, Suivi.Valeur.Arrondi(0), Suivi.Valeur)
          If (org.EstEde) Then EditCotisation.AvecNombreBovins = True

          If (org.EstGds) Then
            EditCotisation.AvecNombreBovins = True

            ' The three flags come from the Asda record at DateValeur. With no record, only Verte
            ' is set. With Verte and Jaune both true, Verte and VerteJaune are set. With Jaune
            ' alone, only Jaune is set. With neither, all three stay False.
            Dim Asda As CheptelAsda = CheptelAsda.Load(New IdentifiantCheptel(EditCotisation.NumeroTiers), EditCotisation.DateValeur)
            EditCotisation.AvecPartAsdaVerte = (Asda Is Nothing) OrElse Asda.AsdaVerte
            EditCotisation.AvecPartAsdaJaune = (Asda IsNot Nothing) AndAlso (Asda.AsdaJaune And Not Asda.AsdaVerte)
            EditCotisation.AvecPartAsdaVerteJaune = (Asda IsNot Nothing) AndAlso (Asda.AsdaVerte And Asda.AsdaJaune)
          End If

          If (org.EstEde) Then EditCotisation.AvecForfaitElevageBovin = True
          If (org.EstGds) Then EditCotisation.AvecForfaitElevageBovinGds = True

          If (org.EstEde) Then
            ' The Ube values come from the statistics of the previous year, for example 2023 for a
            ' 2024 fee; missing statistics give zero for both values.
            Dim UbeStat As CalculUbe = CalculUbe.Load(EditCotisation.Tiers, EditCotisation.Annee - 1)
            If (UbeStat Is Nothing) Then
              EditCotisation.UbeVache = 0D
              EditCotisation.UbeAutreBovins = 0D
            Else
              EditCotisation.UbeVache = UbeStat.UbeVache
              EditCotisation.UbeAutreBovins = UbeStat.UbeAutresBovins
            End If
          End If
        Else
          EditCotisation.NombreBovins = 0D
        End If
      End If
      ' Articles are regenerated from the updated counts and flags before saving, so that the
      ' saved record reflects the change; this applies to both removing and restoring.
      EditCotisation.RegenererArticles()

      If (EditCotisation.SaveToDatabase) Then
        dBindCotisations.ResetCurrentItem()
        Me.MajMenuContextuel()
      End If
    End If
  End Sub

#End Region ' Ménu contextuel

  Private Sub cmbEspece_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbEspece.ValueChanged
    Me.LoadTypeCotisation()
  End Sub

  Private Sub cmbTypeCotisation_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbTypeCotisation.ValueChanged
    ' Resetting the source to the item type empties the grid, so rows searched under the previous
    ' fee type are not shown under the new one.
    dBindCotisations.DataSource = GetType(CotisationBovineForVerif)
    Me.MajAffiche()
  End Sub

  ''' <summary>
  ''' The commands follow the current row, except during a load, when LoadFacturesExtraites updates
  ''' them itself once binding is finished.
  ''' </summary>
  Private Sub dBindCotisations_CurrentChanged(ByVal sender As Object, ByVal e As EventArgs) Handles dBindCotisations.CurrentChanged
    If (Not _IsDataLoading) Then
      Me.MajMenuContextuel()
    End If
  End Sub

  Private Sub ctlAnnee_AnneeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlAnnee.AnneeChanged
    Me.LoadTypeCotisation()
  End Sub

  Private Sub ctlOrganisme_OrganismeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlOrganisme.OrganismeChanged
    Me.LoadTypeCotisation()
  End Sub

#End Region 'Evènements drop down 

#End Region ' Evènements

#Region " Propriétés "

  ''' <summary>
  ''' DirectCast gives Nothing when there is no current row and throws if the current item is not a
  ''' Cotisation.
  ''' </summary>
  Private ReadOnly Property SelectedCotisation() As Cotisation
    Get
      Return DirectCast(dBindCotisations.Current, Cotisation)
    End Get
  End Property
  ''' <summary>
  ''' Same current item as SelectedCotisation, read as the grid line type so that its computed
  ''' fields, such as NombreBovinsCalcule, can be reached.
  ''' </summary>
  Private ReadOnly Property SelectedLine() As CotisationBovineForVerif
    Get
      Return DirectCast(dBindCotisations.Current, CotisationBovineForVerif)
    End Get
  End Property

#End Region ' Propriétés

#Region " Méthodes "

  ''' <summary>
  ''' Moves the check off any criterion that becomes disabled, and the moves can chain in order. For
  ''' example, take a type whose mode is not LB, SQ or SQOC and that has neither remise nor forfait,
  ''' with FactDiffCalc checked: the check moves to TxNotifElecNotEnough, then to
  ''' AbonneElecSansMvtElec, then to CotOK. CheptVide and CotOK stay enabled whenever a type is
  ''' selected.
  ''' </summary>
  Private Sub MajAffiche()
    'On maj l'affichage en fonction du type de cotisation sélectionné.
    Dim TypeCot As TypeCotisation = cmbTypeCotisation.SelectedModel
    If (TypeCot Is Nothing) Then
      txtModeSelection.Text = String.Empty
      rd_CheptVide.Enabled = False
      rd_FactDiffCalc.Enabled = False
      rd_TxNotifElecNotEnough.Enabled = False
      rd_AbonneElecSansMvtElec.Enabled = False
      rd_CotOK.Enabled = False

      col_AvecAbonnementNotifElectronique.Visible = False
      col_AvecRemiseNotifElectronique.Visible = False
      col_TauxNotifElectronique.Visible = False

      Btn_Rechercher.Enabled = False
      ckShowNonBovin.Visible = False
    Else
      txtModeSelection.Text = TypeCot.LibelleModeSelection
      rd_CheptVide.Enabled = True

      ' Only these three selection modes allow the "invoiced differs from calculated" criterion.
      If (TypeCot.CodeModeSelection = "LB") _
        Or (TypeCot.CodeModeSelection = "SQ") _
        Or (TypeCot.CodeModeSelection = "SQOC") Then
        rd_FactDiffCalc.Enabled = True
      Else
        rd_FactDiffCalc.Enabled = False
        If (rd_FactDiffCalc.Checked) Then
          rd_TxNotifElecNotEnough.Checked = True
        End If
      End If

      If (TypeCot.AvecRemiseNotifElectronique) Then
        rd_TxNotifElecNotEnough.Enabled = True
        col_TauxNotifElectronique.Visible = True
        col_AvecRemiseNotifElectronique.Visible = True
      Else
        rd_TxNotifElecNotEnough.Enabled = False
        col_TauxNotifElectronique.Visible = False
        col_AvecRemiseNotifElectronique.Visible = False
        If (rd_TxNotifElecNotEnough.Checked) Then
          rd_AbonneElecSansMvtElec.Checked = True
        End If
      End If

      If (TypeCot.AvecForfaitNotificationElectronique) Then
        rd_AbonneElecSansMvtElec.Enabled = True
        col_AvecAbonnementNotifElectronique.Visible = True
      Else
        rd_AbonneElecSansMvtElec.Enabled = False
        col_AvecAbonnementNotifElectronique.Visible = False
        If (rd_AbonneElecSansMvtElec.Checked) Then
          rd_CotOK.Checked = True
        End If
      End If

      rd_CotOK.Enabled = True
      Btn_Rechercher.Enabled = True
      ' The option to show non-cattle records makes sense only for the mixed species code "MI".
      ckShowNonBovin.Visible = (TypeCot.CodeEspece = "MI")
    End If

    ' Refreshes the count display through the OnCompteElements override below.
    MyBase.CompteElements()
  End Sub

  ''' <summary>
  ''' The menu item takes its text from the command and is bound to it, so enabling or disabling the
  ''' command in MajMenuContextuel also applies to the item.
  ''' </summary>
  Private Shared Function CreateMenuItem(ByVal command As KryptonCommand) As KryptonContextMenuItem
    If (command Is Nothing) Then Throw New ArgumentNullException("command")

    Dim item As New KryptonContextMenuItem(command.Text)
    item.KryptonCommand = command
    Return item
  End Function

  ''' <summary>
  ''' Starts from the grid's reset menu. CheptVide adds the Annulation and cattle-elements sections,
  ''' TxNotifElecNotEnough adds the remise section, and any other criterion leaves no custom
  ''' sections.
  ''' </summary>
  Private Sub ResetMenuContextuel()
    dGridCotisations.ResetMenuContextuel()
    If (rd_CheptVide.Checked) Then
      Dim newitems As New KryptonContextMenuItems
      Dim newitemsRemettreEltsBovins As New KryptonContextMenuItems
      Dim cdAnnule As KryptonContextMenuItem = CreateMenuItem(cdAnnuleCotis), cdOteAnnul As KryptonContextMenuItem = CreateMenuItem(cdOteAnnulationCotis), cdRemoveEltsBovins As KryptonContextMenuItem = CreateMenuItem(cdRemettreEltsBovins), cdRetirerElts As KryptonContextMenuItem = CreateMenuItem(cdRetirerEltsBovins)

      newitems.Items.Add(cdAnnule)
      newitems.Items.Add(cdOteAnnul)

      Me.dGridCotisations.ContextAddHeading("Annulation")
      Me.dGridCotisations.ContextAddMenuItems(newitems)

      newitemsRemettreEltsBovins.Items.Add(cdRetirerElts)
      newitemsRemettreEltsBovins.Items.Add(cdRemoveEltsBovins)

      Me.dGridCotisations.ContextAddHeading("Eléments 'Bovins'")
      Me.dGridCotisations.ContextAddMenuItems(newitemsRemettreEltsBovins)
    End If

    If (rd_TxNotifElecNotEnough.Checked) Then
      Dim newitems As New KryptonContextMenuItems
      Dim cdRemiseElec As KryptonContextMenuItem = CreateMenuItem(cdRemise), cdNoRemiseElec As KryptonContextMenuItem = CreateMenuItem(cdNoRemise)

      newitems.Items.Add(cdRemiseElec)
      newitems.Items.Add(cdNoRemiseElec)

      Me.dGridCotisations.ContextAddHeading("Remise Notification Electronique")
      Me.dGridCotisations.ContextAddMenuItems(newitems)
    End If
  End Sub

  ''' <summary>
  ''' Enabling depends on EspeceRegroupement: "B" allows cancel or uncancel according to the current
  ''' state, "M" allows removing cattle elements, and "Z" allows restoring them only when the
  ''' calculated count is above zero. The remise pair always follows the record's current flag.
  ''' </summary>
  Private Sub MajMenuContextuel()
    Dim Cotisation As Cotisation = Me.SelectedCotisation
    Dim vueCotisation As CotisationBovineForVerif = Me.SelectedLine

    If (Cotisation Is Nothing) Then
      cdAnnuleCotis.Enabled = False
      cdOteAnnulationCotis.Enabled = False
      cdRetirerEltsBovins.Enabled = False
      cdRemettreEltsBovins.Enabled = False
      cdRemise.Enabled = False
      cdNoRemise.Enabled = False
    Else
      cdAnnuleCotis.Enabled = (Not Cotisation.FactureAnnule) And (Cotisation.EspeceRegroupement = "B")
      cdOteAnnulationCotis.Enabled = (Cotisation.FactureAnnule) And (Cotisation.EspeceRegroupement = "B")
      cdRetirerEltsBovins.Enabled = Cotisation.EspeceRegroupement = "M"
      cdRemettreEltsBovins.Enabled = (Cotisation.EspeceRegroupement = "Z") And (vueCotisation.NombreBovinsCalcule > 0)

      cdRemise.Enabled = Not Cotisation.AvecRemiseNotifElectronique
      cdNoRemise.Enabled = Cotisation.AvecRemiseNotifElectronique
    End If
  End Sub

  ''' <summary>
  ''' Types are loaded only when the year, organisme and species are all set. A missing input, or a
  ''' load that returns no type, falls through to clearing the combo, so MajAffiche then disables
  ''' the criteria and the search.
  ''' </summary>
  Private Sub LoadTypeCotisation()
    If (ctlAnnee.Annee IsNot Nothing) AndAlso (ctlOrganisme.Organisme IsNot Nothing) Then
      Dim especeModel As RefFacturationDivers = TryCast(cmbEspece.SelectedModel, RefFacturationDivers)

      If (especeModel IsNot Nothing) Then
        'Charge les types de cotisation via données (pour avoir les codes regroupement)
        Dim typeCotCol As New IntegerComboItemCollection
        For Each typecot As TypeCotisation In TypeCotisationCollection.Load(especeModel.ValRef, ctlAnnee.Annee, Me.ctlOrganisme.Organisme)
          typeCotCol.Add(typecot.IdTypeCotisation, typecot.Libelle, typecot)
        Next

        If (typeCotCol IsNot Nothing) AndAlso (typeCotCol.Count <> 0) Then
          cmbTypeCotisation.Initialize(typeCotCol)
          Me.MajAffiche()
          Exit Sub
        End If
      End If
    End If
    cmbTypeCotisation.Clear()
    Me.MajAffiche()
  End Sub

  ''' <summary>
  ''' Does nothing without a selected type. The grid is first bound to the empty item type, so if
  ''' Load returns Nothing it stays empty rather than keeping the old rows. The six check states and
  ''' HandleBaseFormEvents are passed to the load.
  ''' </summary>
  Private Sub LoadFacturesExtraites()
    Dim TypeCot As TypeCotisation = TryCast(cmbTypeCotisation.SelectedModel, TypeCotisation)
    If (TypeCot IsNot Nothing) Then
      _IsDataLoading = True
      Me.dBindCotisations.DataSource = GetType(CotisationBovineForVerif)
      _CotExtraites = CotisationBovineForVerifCollection.Load(TypeCot, Me.rd_CotOK.Checked, Me.rd_FactDiffCalc.Checked, Me.rd_CheptVide.Checked, Me.rd_TxNotifElecNotEnough.Checked, Me.rd_AbonneElecSansMvtElec.Checked, Me.ckShowNonBovin.Checked, AddressOf Me.HandleBaseFormEvents)
      If _CotExtraites IsNot Nothing Then Me.dBindCotisations.DataSource = _CotExtraites
      _IsDataLoading = False
      MyBase.CompteElements()
      Me.MajMenuContextuel()
    End If
  End Sub

#End Region ' Méthodes 

#Region " Méthodes Overriden "

#Region " Méthodes Overridables : OnXXX "

  ''' <summary>
  ''' Shows the same bound count in both the status bar and the grid header.
  ''' </summary>
  Protected Overrides Sub OnCompteElements(ByVal e As EventArgs)
    MyBase.OnCompteElements(e)
    MyBase.StatusSetInfo(FormIcons.Information, "Nb cotisations : {0}", Me.dBindCotisations.Count)
    Me.hgrCotisations.ValuesPrimary.Description = "Nb : {0}".ToFormatInvariant(Me.dBindCotisations.Count)
  End Sub

#End Region ' Méthodes Overridables : OnXXX

#Region " Méthodes Overridables : Actions principales "

  ''' <summary>
  ''' Status text shown while the search query runs.
  ''' </summary>
  Protected Overrides Sub BeginExecQueryAction(ByVal e As BeginExecQueryEventArgs)
    MyBase.BeginExecQueryAction(e)
    MyBase.StatusSetInfo(FormIcons.Loupe, "Recherche des cotisations ...", True)
  End Sub

  ''' <summary>
  ''' Status text shown while the found records are loaded.
  ''' </summary>
  Protected Overrides Sub BeginLoadDataAction(ByVal e As BeginLoadDataEventArgs)
    MyBase.BeginLoadDataAction(e)
    MyBase.StatusSetInfo(FormIcons.Import, "Chargement des cotisations ...", True)
  End Sub

#End Region ' Méthodes Overridables : Actions principales

#End Region ' Méthodes Overriden

#Region " Events Handlers "

  ''' <summary>
  ''' Finds the edited record in _CotExtraites by its ObjectId. Only an Update replaces the item; if
  ''' the record is not in the list, it exits without recounting. Every other action changes nothing
  ''' and only recounts.
  ''' </summary>
  Private Sub MajCotisation_CotisationUpdated(ByVal sender As Object, ByVal e As CotisationUpdatedEventArgs)
    If (_CotExtraites IsNot Nothing) AndAlso (e.CurrentCotisation IsNot Nothing) Then
      Dim Index As Integer = Me._CotExtraites.FindObjectIndexByGuid(e.CurrentCotisation.ObjectId)
      Select Case e.Action
        Case ActionRealiseSurObjet.Update
          If (Index = -1) Then
            Exit Sub
          Else
            Dim CotisationBovForVerif As CotisationBovineForVerif = e.CurrentCotisation
            Me._CotExtraites(Index) = CotisationBovForVerif
          End If

        Case ActionRealiseSurObjet.Delete
        Case ActionRealiseSurObjet.Creation
        Case ActionRealiseSurObjet.None
        Case ActionRealiseSurObjet.Lecture
      End Select
      MyBase.CompteElements()
    End If
  End Sub

#End Region ' Events Handlers

#End Region ' Méthodes

End Class
End Namespace
