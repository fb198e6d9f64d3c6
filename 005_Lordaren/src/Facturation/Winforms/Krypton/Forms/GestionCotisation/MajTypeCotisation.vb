Imports System.ComponentModel
Imports Lordaren.Facturation.Objets
Imports GallaTor.Winforms
Imports DictionarySpecialized = Lordaren.Facturation.Objets.DictionarySpecialized
Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports GallaTor.Winforms.Krypton.Forms
Imports GallaTor.Winforms.Krypton.Controls
Imports GallaTor.UI.Specialized
Imports GallaTor.UI.Core

Namespace Facturation.Winforms.Krypton.Forms.GestionCotisation
''' <summary>
''' Class contenant la fenêtre d'affichages les caractéristiques d'un type de cotisation.
''' </summary>
''' <remarks></remarks>
Public NotInheritable Class MajTypeCotisation
  Inherits BaseForm


#Region " Déclarations and terminaison de la forme "
  ''' <summary>
  ''' Constructeur pour la gestion d'un type de cotisation.
  ''' </summary>
  ''' <param name="typeCotis">Type cotisation à gérer.</param>
  ''' <param name="mode">Mode d'affichage. Utilisés des procédures quand on lance l'ajout.</param>
  ''' <exception cref="T:System.ArgumentNullException">Si <paramref name="typeCotis"/> ne réfère à aucun
  ''' type cotisation.</exception>
  ''' <remarks></remarks>
  Public Sub New(ByVal typeCotis As TypeCotisation, ByVal mode As ModeMajObjet)

    ' Cet appel est requis par le Concepteur Windows Form.
    Me.InitializeComponent()

    ' Ajouter une initialisation quelconque après l'appel InitializeComponent().
    _Mode = ModeMajObjet.Lecture

    ' Correctif "anchor" de <Pan_AvertModifInterdite> et de <btnFermer>
    ' afin conserver le "bas" de ces contrôles à "bas" de la fenetre.
    Me.Pan_AvertModifInterdite.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom
    ' The designer anchors the warning panel to the right as well. Dropping Right keeps its width
    ' fixed now that the window becomes resizable below.
    Me.btnFermer.Anchor = AnchorStyles.Right Or AnchorStyles.Bottom


    ' Bypass problème avec animation de la redimension que l'on peut avoir au niveau du design.
    Me.FormBorderStyle = FormBorderStyle.Sizable

    ' This check has to come before the copy below, which would otherwise fail on a null reference
    ' instead of reporting the bad argument.
    If typeCotis Is Nothing Then
      Throw New ArgumentNullException("typeCotis")
    End If

    ' Duplication pour ne pas tomber des "payloads" avec possiblement reload de l'objet lui même.
    Me._TypeCotisation = typeCotis.Copy
    ' From here on, the mode is the one chosen by the caller. The Lecture value set above only
    ' lasts until this line.
    Me._Mode = mode
    ' Correction d'un bug. Permettant de ne pas valider le nouvel article lajouté à la volée avant que le champs <Facultatif> ait été renseigné.
    Me._TypeCotisation.Articles.AutoValidateOnAdding = False
    ' Both child lists, the articles and the 'coup dur' details, get the same two settings because
    ' both grids let the user add rows and remove them with <Suppr>.
    Me._TypeCotisation.Articles.DeleteOnListRemove = True
    ' New details are not validated as soon as they are added, the same as for articles.
    Me._TypeCotisation.DetailsCoupDurVolaille.AutoValidateOnAdding = False
    Me._TypeCotisation.DetailsCoupDurVolaille.DeleteOnListRemove = True

    ' Abonnement aux différents évènements.
    AddHandler Me._TypeCotisation.DataStateChanged, AddressOf Me._TypeCotisation_DataStateChanged

    ' Chargement des combobox
    LoadCombos()

    ' Liaision aux données
    Me.dBindTypeCotisation.DataSource = Me._TypeCotisation

    ' Affiche les champs propres à l'espèce traitée par la cotisation.
    Select Case Me._TypeCotisation.CodeEspece
      ' Pages for other species are removed, not just disabled, so only the matching options can
      ' be seen. The tab control starts hidden and is shown only for the four codes below.
      Case "BO"
        ' Bovins
        Me.tabEspeces.SelectedTab = Me.tabPgBovins
        Me.tabEspeces.TabPages.Remove(Me.tabPgOviCap)
        Me.tabEspeces.TabPages.Remove(Me.tabPgVolailles)
        Me.tabEspeces.Visible = True
      Case "OC"
        ' Ovin - Caprin
        Me.tabEspeces.TabPages.Remove(Me.tabPgBovins)
        Me.tabEspeces.SelectedTab = Me.tabPgOviCap
        Me.tabEspeces.TabPages.Remove(Me.tabPgVolailles)
        Me.tabEspeces.Visible = True
      Case "VO"
        ' Volailles
        Me.tabEspeces.TabPages.Remove(Me.tabPgBovins)
        Me.tabEspeces.TabPages.Remove(Me.tabPgOviCap)
        Me.tabEspeces.SelectedTab = Me.tabPgVolailles
        Me.tabEspeces.Visible = True
      ' Multi-species keeps both the cattle and the sheep/goat pages. Only the poultry page is
      ' removed.
      Case "MI"
        ' Multi-espèces
        Me.tabEspeces.SelectedTab = Me.tabPgBovins
        Me.tabEspeces.TabPages.Remove(Me.tabPgVolailles)
        Me.tabEspeces.Visible = True
      Case Else
        Me.tabEspeces.Visible = False
    End Select

    ' Mise à jour de l'affichage 
    Me.MajAffiche()
    Me.MajButtons()

  End Sub

  ''' <summary>
  ''' In add mode, each combo takes its first item and EndEdit then writes these choices into the
  ''' copy. A new type therefore starts with a prestation, department, sub-type and selection mode.
  ''' Which item comes first depends on the order the lists are built in LoadCombos.
  ''' </summary>
  Private Sub MajTypeCotisation_FormLoaded(ByVal sender As Object, ByVal e As EventArgs) Handles Me.FormLoaded

    'Positionne le  premier item de la combobox pour éviter la synchro combobox-datagridview -------> bug DataGriiView.currentCellChanged appelé 2 fois
    If Me._Mode = ModeMajObjet.Ajout Then
      Me.cmbPrestation.SelectFirstItem()
      Me.cmbDepartement.SelectFirstItem()
      Me.cmbSousType.SelectFirstItem()
      Me.cmbModeSelection.SelectFirstItem()
      ' The prestation and selection-mode bindings only write back on validation. This call pushes
      ' their values at once, together with the other two.
      Me.dBindTypeCotisation.EndEdit()
    End If
  End Sub
#End Region

#Region " Attributs "
  ''' <summary>
  ''' Type cotisation en cours de gestion.
  ''' </summary>
  ''' <remarks></remarks>
  Private ReadOnly _TypeCotisation As Lordaren.Facturation.Objets.TypeCotisation
  ''' <summary>
  ''' Mode de mise à jour
  ''' </summary>
  ''' <remarks></remarks>
  Private _Mode As ModeMajObjet
#End Region

#Region " Evènements "
  ''' <summary>
  '''   Evènement déclenché lorsque la création ou mise à jour du type cotisation est terminée.
  ''' </summary>
  ''' <remarks></remarks>
  Public Event TypeCotisationUpdated As EventHandler(Of TypeCotisationUpdatedEventArgs)

  ''' <summary>
  '''   Déclenche l'évènement <see cref='E:TypeCotisationUpdated' />.
  ''' </summary>
  ''' <param name='e'>Instance de <see cref='TypeCotisationUpdatedEventArgs'/> 
  ''' correspondant au type cotisation concerné par la mise à jour.</param>
  ''' <remarks></remarks>
  Private Sub OnTypeCotisationUpdated(ByVal e As TypeCotisationUpdatedEventArgs)

    'Déclenche l'évènement
    RaiseEvent TypeCotisationUpdated(Me, e)

  End Sub

#Region " Gestion de la forme "
  ''' <summary>
  ''' Evènement sur le clic du bouton "Fermer".
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub btnFermer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFermer.Click

    'Verifie si on doit valider les modifications ou annuler avant de fermer la fenêtre
    If Me.CheckSaveState = UserMessageResponse.Yes Then
      Me.Save()
    Else
      ' Any answer other than Yes reverts the copy. That includes None, which is returned when
      ' nothing changed or when saving is not allowed.
      Me.Reload()
    End If

    Me.Close()

  End Sub
#End Region

#Region " Mise à jour des données "
  ''' <summary>
  ''' Evènement sur le clic du bouton "Annuler les modifications".
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub Btn_Annuler_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_Annuler.Click

    'Curseur en attente
    MyBase.CursorSetHourglass()

    ' Recharge les données de l'objet
    Me.Reload()

    ' Sauvegarde annulée. Le type cotisation a été remis dans l'état précédent.
    ' Déclenchement de l'évènement `TypeCotisationUpdated`.
    Me.OnTypeCotisationUpdated( _
      New TypeCotisationUpdatedEventArgs( _
        Me._TypeCotisation, _
        ActionRealiseSurObjet.Abandon))

    'Curseur par défaut
    MyBase.CursorSetDefaut()

  End Sub

  ''' <summary>
  ''' Evènement sur le clic du bouton "Enregistrer les modifications".
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub Btn_Enregistrer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_Enregistrer.Click

    'Curseur en attente
    MyBase.CursorSetHourglass()

    'Sauvegarde
    Me.Save()

    'Curseur par défaut
    MyBase.CursorSetDefaut()

  End Sub

#Region " DataGridView "
  ''' <summary>
  ''' Evènement lancé pour la gestion de la saisie.
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub dgwArticles_DataError(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles dgwArticles.DataError

    ' Handling this event stops the grid from showing its own error dialog. Cancel rejects the
    ' offending value so it never reaches the bound article.
    e.Cancel = True

  End Sub

  ''' <summary>
  ''' Same rule for the 'coup dur' grid: the error dialog is suppressed and the value rejected.
  ''' </summary>
  Private Sub dGridDetailsCoupDurVolaille_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles dGridDetailsCoupDurVolailles.DataError

    e.Cancel = True

  End Sub
#End Region

#End Region

#Region " Gestion de la modification "
  ''' <summary>
  ''' Evènement lancé après un activation automatique de la 'dgwArticles'.
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks>Lancé au moment où la grille est en mode new.</remarks>
  Private Sub dBindTypeCotisArticle_AddingNew(ByVal sender As System.Object, ByVal e As System.ComponentModel.AddingNewEventArgs) Handles dBindTypeCotisArticle.AddingNew

    'Ajout d'un nouvel article
    e.NewObject = Me._TypeCotisation.NewArticle

  End Sub

  ''' <summary>
  ''' Evènement lancé si la collection 'Articles' est modifiée.
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub dBindTypeCotisArticle_ListChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.ListChangedEventArgs) Handles dBindTypeCotisArticle.ListChanged

    'Mise à jour du nombre total d'article par rapport à la liste dans le groupbox 'hgrArticles'
    Me.hgrArticles.ValuesPrimary.Description = "Nb. articles : {0}".ToFormatInvariant(Me.dBindTypeCotisArticle.Count)

  End Sub

  ''' <summary>
  ''' Ajout d'un nouveau détail "coup dur" lors du clic sur la dernière ligne.
  ''' </summary>
  ''' <param name="sender">Expéditeur</param>
  ''' <param name="e">Argument de l'événement.</param>
  Private Sub dBindDetailCoupDurVolailles_AddingNew(sender As Object, e As System.ComponentModel.AddingNewEventArgs) Handles dBindDetailsCoupDurVolailles.AddingNew

    'Ajout d'un nouveau détail
    e.NewObject = Me._TypeCotisation.NewDetailCoupDurVolaille

  End Sub


  ''' <summary>
  ''' Changement d'état d'un changement d'état de la checkBox "Avec article facultatif"
  ''' </summary>
  Private Sub ck_AvecArticleFacultatif_CheckedChanged(sender As Object, e As EventArgs) Handles ck_AvecArticleFacultatif.CheckedChanged

    'Maj de l'affichage du champ "Titre article facultatif".
    Me.MajAffiche()

  End Sub


  ''' <summary>
  ''' Each of these check boxes controls one dependent field: the electronic-notification rate, the
  ''' N98 allowance, the forced value date and the 'coup dur' grid. MajAffiche recomputes whether
  ''' each one is enabled or visible.
  ''' </summary>
  Private Sub chk_CheckedChanged(sender As Object, e As EventArgs) Handles chkRemiseN98.CheckedChanged,
    chkAvecRemiseElect.CheckedChanged, ckCaisseCoupDurVolailles.CheckedChanged, ckForceDateCreation.CheckedChanged
    Me.MajAffiche()
    ' The three fields are repainted so their new enabled state shows straight after the click.
    Me.txtRemiseElect.Refresh()
    Me.txtFranchiseN98.Refresh()
    Me.txtDtCreationForcee.Refresh()
  End Sub

  ''' <summary>
  ''' Evènement lancé si la propriété 'DataState' de _TypeCotisation est modifiée.
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub _TypeCotisation_DataStateChanged(ByVal sender As System.Object, ByVal e As GallaTor.Objets.Core.DataStateChangedEventArgs)

    'Lancement de la mise à jour des boutons 
    Me.MajButtons()

  End Sub
#End Region

#Region " Méthodes privées "
  ''' <summary>
  ''' Chargement des données associées aux combos
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub LoadCombos()

    'Vérification de l'objet 'TypeCotisation'
    If Me._TypeCotisation Is Nothing Then
      Exit Sub
    End If

    'Déclaration des variables
    Dim dicoModeDecompteCotisation As DictionarySpecialized.CotisationModeDecompteDictionary = DictionarySpecialized.CotisationModeDecompteDictionary.NewInstance()
    Dim refModeCotisation As New RefDiversComboItemCollection

    'Mode De décompte
    For Each modeDecompte As RefFacturationDivers In dicoModeDecompteCotisation.Values
      ' "*" marks a counting mode that is valid for every species. Example: for "BO", the modes
      ' kept are those tagged "B" or "*". A mode is added at most once, because only one of the
      ' four tests can match the species code.
      If Me._TypeCotisation.CodeEspece = "BO" And (modeDecompte.ExtraData = "B" Or modeDecompte.ExtraData = "*") Then refModeCotisation.Add(modeDecompte)
      If Me._TypeCotisation.CodeEspece = "OC" And (modeDecompte.ExtraData = "Z" Or modeDecompte.ExtraData = "*") Then refModeCotisation.Add(modeDecompte)
      If Me._TypeCotisation.CodeEspece = "VO" And (modeDecompte.ExtraData = "V" Or modeDecompte.ExtraData = "*") Then refModeCotisation.Add(modeDecompte)
      ' Multi-species accepts the cattle ("B") and sheep/goat ("Z") modes as well as its own "M".
      If Me._TypeCotisation.CodeEspece = "MI" And (modeDecompte.ExtraData = "M" Or modeDecompte.ExtraData = "B" Or modeDecompte.ExtraData = "Z" Or modeDecompte.ExtraData = "*") Then refModeCotisation.Add(modeDecompte)
    Next
    ' Any species other than the four above gets an empty list of counting modes.
    dBindModeDecompte.DataSource = refModeCotisation

    'Chargement de la combo avec le(s) prestations 
    Dim prestations As PrestationCollection
    Dim prestaItems As New IntegerComboItemCollection
    ' Only prestations in effect on the first day of the campaign are offered.
    Dim dateComboPrestaEffet As Date = Me._TypeCotisation.Campagne.PremierJour

    Select Case Me._TypeCotisation.CodeEspece
      Case "BO" : prestations = PrestationCollection.Load(Me._TypeCotisation.OrganismePrestation, dateComboPrestaEffet, "COBO")
      Case "OC" : prestations = PrestationCollection.Load(Me._TypeCotisation.OrganismePrestation, dateComboPrestaEffet, "COOC")
      Case "VO" : prestations = PrestationCollection.Load(Me._TypeCotisation.OrganismePrestation, dateComboPrestaEffet, "COVO")
      Case "MI" : prestations = PrestationCollection.Load(Me._TypeCotisation.OrganismePrestation, dateComboPrestaEffet, "COMI")
      ' This throws inside the constructor, so the window cannot be built for any species outside
      ' these four.
      Case Else : Throw New NotImplementedException("L'espèce <{0}> n'est pas gérée pour déterminer les prestations à proposer.".ToFormatInvariant(Me._TypeCotisation.CodeEspece))
    End Select
    For Each prestation As Prestation In prestations
      prestaItems.Add(prestation.IdPrestation, prestation.LibellePrestation, prestation)
    Next
    Me.cmbPrestation.Initialize(prestaItems)

    'Combo des selection.
    Dim selectionItems As DictionarySpecialized.CotisationDeptSelectionDictionary = DictionarySpecialized.CotisationDeptSelectionDictionary.NewInstance()
    Dim defaultRefs As RefFacturationDiversCollection = RefFacturationDiversCollection.NewInstance
    ' The order of the Add calls matters, because the first item becomes the default in add mode.
    ' Example: CRAEL defaults to "AL", ALSVO to "67". Organismes not listed get an empty
    ' department list.
    Select Case Me._TypeCotisation.CodeOrganisme
      Case "ATMRU", "CAIAE", "CARAE", "CRAEL", "GDSAL"
        defaultRefs.Add(selectionItems.Item("AL")) : defaultRefs.Add(selectionItems.Item("67")) : defaultRefs.Add(selectionItems.Item("68"))
      Case "ALSVO"
        defaultRefs.Add(selectionItems.Item("67")) : defaultRefs.Add(selectionItems.Item("68")) : defaultRefs.Add(selectionItems.Item("AL")) : defaultRefs.Add(selectionItems.Item("TD"))
      Case "EDE67", "GDS67"
        defaultRefs.Add(selectionItems.Item("67"))
    End Select
    Dim cmbSelectionItems As New RefDiversComboItemCollection
    For Each sel As RefFacturationDivers In defaultRefs : cmbSelectionItems.Add(sel) : Next
    Me.cmbDepartement.Initialize(cmbSelectionItems)


    'Combo des sous-types
    Dim defaultSstType As RefFacturationDiversCollection = RefFacturationDiversCollection.NewInstance
    Dim selectionSstType As DictionarySpecialized.CotisationSousTypeDictionary = DictionarySpecialized.CotisationSousTypeDictionary.NewInstance()
    ' Sub-types depend on both the organisme and the species. A combination not listed here gives
    ' an empty combo.
    Select Case Me._TypeCotisation.CodeOrganisme
      Case "CAIAE" : Select Case Me._TypeCotisation.CodeEspece
                        Case "BO" : defaultSstType.Add(selectionSstType.Item("COBO"))
                        Case "OC" : defaultSstType.Add(selectionSstType.Item("COOC"))
                        Case "MI" : defaultSstType.Add(selectionSstType.Item("COMI"))
                      End Select
      Case "CRAEL", "CARAE" :
                      Select Case Me._TypeCotisation.CodeEspece
                        Case "BO" : defaultSstType.Add(selectionSstType.Item("COBO")) : defaultSstType.Add(selectionSstType.Item("IPG")) : defaultSstType.Add(selectionSstType.Item("FOIP"))
                        Case "OC" : defaultSstType.Add(selectionSstType.Item("COOC"))
                      End Select
      Case "ATMRU" : Select Case Me._TypeCotisation.CodeEspece
                        Case "BO" : defaultSstType.Add(selectionSstType.Item("COBO"))
                        Case "OC" : defaultSstType.Add(selectionSstType.Item("COOC"))
                      End Select
      Case "EDE67" : If Me._TypeCotisation.CodeEspece = "BO" Then defaultSstType.Add(selectionSstType.Item("IPG"))
      ' In a single-line If, every statement after Then belongs to the If. All three sub-types are
      ' therefore added only for species "BO".
      Case "GDS67" : If Me._TypeCotisation.CodeEspece = "BO" Then defaultSstType.Add(selectionSstType.Item("COBG")) : defaultSstType.Add(selectionSstType.Item("GDS")) : defaultSstType.Add(selectionSstType.Item("FOGD"))
      Case "GDSAL" : Select Case Me._TypeCotisation.CodeEspece
                        Case "BO" : defaultSstType.Add(selectionSstType.Item("COBG"))
                        Case "OC" : defaultSstType.Add(selectionSstType.Item("COOG"))
                      End Select
      ' ALSVO offers sub-types only for poultry.
      Case "ALSVO" : If Me._TypeCotisation.CodeEspece = "VO" Then
          defaultSstType.Add(selectionSstType.Item("COVO")) : defaultSstType.Add(selectionSstType.Item("COVC")) : defaultSstType.Add(selectionSstType.Item("COVL"))
                     End If
    End Select
    Dim cmbSstypeItems As New RefDiversComboItemCollection
    For Each sel As RefFacturationDivers In defaultSstType : cmbSstypeItems.Add(sel) : Next
    Me.cmbSousType.Initialize(cmbSstypeItems)

    'Chargement de la combo avec les tarifs existant
    Dim tarifComboItems As New IntegerComboItemCollection() From {{0, "[Tarifs multiples]", 0}}
    ' The tariff list is read once, at a date chosen here: the forced value date when that option
    ' is set, otherwise the first day of the campaign. Ticking "Forcer la date de valeur" later in
    ' the window does not reload this list. The list always starts with id 0, "[Tarifs
    ' multiples]", ahead of the loaded tariffs.
    Dim dateComboTarifArticle As Date = If(Me._TypeCotisation.ForcerDateValeur, Me._TypeCotisation.DateValeurForcee,
                                                                                         Me._TypeCotisation.Campagne.PremierJour)

    For Each tarif As TarifArticle In _
                TarifArticleCollection.Load(dateComboTarifArticle, Me._TypeCotisation.OrganismePrestation, GallaTor.Objets.Core.TriState.True)
      tarifComboItems.Add(tarif.IdTarifArticle, tarif.LibelleReferencePrixHT, tarif)
    Next
    Me.dBindTarifs.DataSource = tarifComboItems

    ' Chargement de la combo avec les modes de sélection.
    Dim defaultModeSelect As RefFacturationDiversCollection = RefFacturationDiversCollection.NewInstance
    Dim selectionModeSelect As DictionarySpecialized.CotisationModeSelectionDictionary = DictionarySpecialized.CotisationModeSelectionDictionary.NewInstance()
    ' Each species is offered a fixed set of selection modes. Multi-species only offers "SQOC".
    Select Case Me._TypeCotisation.CodeEspece
      Case "BO" : defaultModeSelect.Add(selectionModeSelect.Item("LB")) : defaultModeSelect.Add(selectionModeSelect.Item("SQ"))
      Case "OC" : defaultModeSelect.Add(selectionModeSelect.Item("DTOC"))
      Case "VO" : defaultModeSelect.Add(selectionModeSelect.Item("LIAV"))
      Case "MI" : defaultModeSelect.Add(selectionModeSelect.Item("SQOC"))
    End Select
    Dim cmbModeselectItems As New RefDiversComboItemCollection
    For Each sel As RefFacturationDivers In defaultModeSelect : cmbModeselectItems.Add(sel) : Next
    Me.cmbModeSelection.Initialize(cmbModeselectItems)

    'Liaison avec les types de volaille.
    Dim dicoAtmVolaille As DictionarySpecialized.EspeceAtmVolailleDictionary = DictionarySpecialized.EspeceAtmVolailleDictionary.NewInstance()
    ' The poultry types are loaded whatever the species, because the 'coup dur' grid always exists
    ' in the form.
    Me.dBindTypeVolaille.DataSource = dicoAtmVolaille.Values

  End Sub

  ''' <summary>
  ''' This recomputes the warning, the title and every control's enabled or visible state from the
  ''' mode, the rights, the read-only flag and whether the type is already in use. It finishes by
  ''' updating the buttons.
  ''' </summary>
  Private Sub MajAffiche()

    'Vérifie si aucun objet n'a été retourné pour le type de cotisation.
    If Me._TypeCotisation Is Nothing Then
      Exit Sub
    End If

    'Affichage ou non de l'avertissement
    Me.Pan_AvertModifInterdite.Visible = _
      (Not Me._TypeCotisation.IsAllowedModification And Not Me._TypeCotisation.IsReadOnly) _
      Or (Me._TypeCotisation.EstUtilise)

    ' Mise à jour du texte de la bande d'avertissement.
    If Not Me._TypeCotisation.IsAllowedModification And Not Me._TypeCotisation.IsReadOnly Then
      ' ToFormatInvariant applies only to the second literal, so the {0} placeholder has to stay
      ' in that part. When the user both lacks rights and the type is in use, the rights message
      ' wins.
      Me.Lbl_Avertissement.Text = "ATTENTION : Ce type de cotisation n'est pas modifiable " _
      & "car vous ne disposez pas de droits de type <{0}>.".ToFormatInvariant(Me._TypeCotisation.Organisme.LibelleCourt)
    ElseIf Me._TypeCotisation.EstUtilise Then
      Me.Lbl_Avertissement.Text = "ATTENTION : Ce type de cotisation est utilisé au niveau de certaines " _
                               & "cotisations et n'est par conséquent plus modifiable."
    End If

    ' Mise à jour du titre
    Me.BanniereTitre = If(Me._Mode = ModeMajObjet.Ajout, "Ajout d'un nouveau type de cotisation ",
              "Mise à jour du type de cotisation n°{0}".ToFormatInvariant(Me._TypeCotisation.IdTypeCotisation))

    ' Caractéristiques supplémentaires.
    Dim modifAutorise As Boolean = If(Me._Mode = ModeMajObjet.Ajout,
                                      Not Me._TypeCotisation.EstUtilise And Me._TypeCotisation.IsAllowedAjout And Not Me._TypeCotisation.IsReadOnly,
          Not Me._TypeCotisation.EstUtilise And Me._TypeCotisation.IsAllowedModification And Not Me._TypeCotisation.IsReadOnly)

    ' Gestion du département d'une selection. 
    ' Cas QUARELIA ET COOPERATIVES --> Pas de département. C'est forcément local.
    Select Case Me._TypeCotisation.CodeOrganisme
      ' For GDS67 and EDE67, the department is written back as "67" every time this runs,
      ' including after a reload. The combo stays locked, so these organismes always keep "67".
      Case "CRAEL", "ALSVO", "GDSAL" : Me.cmbDepartement.ListeEnabled = modifAutorise

      'Cas 67 --> Pas de département, c'est forcément local. "67"
      Case "GDS67", "EDE67": Me._TypeCotisation.CodeDepartementSelection = "67" : Me.cmbDepartement.ListeEnabled = False

      Case Else : Me.cmbDepartement.ListeEnabled = modifAutorise
    End Select

    ' Gestion de la combo des modes sélections. Toujours accessible sauf à la droite consultation.
    Me.cmbModeSelection.ListeEnabled = modifAutorise

    ' Gestion de la combo des sous-types. Toujours accessible sauf à la droite consultation.
    Me.cmbSousType.ListeEnabled = modifAutorise

    ' Gestion du rattachement d'une prestation. Possibilité de rattacher à une autre prestations que celle qui est datée ou pas. 
    Me.cmbPrestation.ListeEnabled = modifAutorise

    ' Champs article facultatif : Accessibilité et visibilité.
    Me.ck_AvecArticleFacultatif.Enabled = modifAutorise
    Me.txtTitreArticleFacultatif.Visible = Me.ck_AvecArticleFacultatif.Checked 'Invisible avant sélection. Saut de ligne dans le layout des contrôles.
    Me.txtTitreArticleFacultatif.TextEnabled = modifAutorise 'Disponible suivant la droit de modif. S'il n'est pas visible le layout saute plusieurs ligne. => défaut d'affichage de la fenêtre.

    ' Gestion des champs du choix des bovins
    Me.txtLibelle.TextEnabled = modifAutorise
    Me.txtNbBovinMin.TextEnabled = modifAutorise
    Me.txtNbBovinMax.TextEnabled = modifAutorise
    Me.ck_NbBovinsArrondi.Enabled = modifAutorise

    ' Gestion des checks boxs Bovins
    Me.ckAvecCotisationCPB.Enabled = modifAutorise
    Me.ckAvecVeauxCPB.Enabled = modifAutorise
    Me.chkAvecRemiseElect.Enabled = modifAutorise
    ' Fields that depend on a check box are editable only when the user has the right and the box
    ' is ticked.
    Me.txtRemiseElect.TextEnabled = modifAutorise And Me.chkAvecRemiseElect.Checked
    Me.chkRemiseN98.Enabled = modifAutorise
    Me.txtFranchiseN98.TextEnabled = modifAutorise And Me.chkRemiseN98.Checked
    Me.ckAvecForfaitNotifElec.Enabled = modifAutorise
    Me.ckAvecFacturationBouclesNaisBovin.Enabled = modifAutorise
    Me.ckAvecFacturationN10.Enabled = modifAutorise
    Me.ckAvecFacturationN98.Enabled = modifAutorise
    Me.ckAvecFactMouvements.Enabled = modifAutorise
    Me.ckAvecFacturationR2.Enabled = modifAutorise
    Me.ckAvecFacturationR2Elec.Enabled = modifAutorise
    Me.ckAvecFacturationR2Conv.Enabled = modifAutorise

    ' Gestion des checks boxs Ovi-Cap
    Me.dtRechActifsOC.DateEnabled = modifAutorise
    Me.chkOnlyActifsDateJour.Enabled = modifAutorise
    Me.ckForfaitNotifElecOC.Enabled = modifAutorise
    Me.ckAvecDocCircOC.Enabled = modifAutorise

    'Gestion des checks boxs "Volailles".
    Me.ckForfElevVolailles.Enabled = modifAutorise
    Me.ckDetailVolailles.Enabled = modifAutorise
    Me.ckForceDateCreation.Enabled = modifAutorise
    Me.txtDtCreationForcee.DateEnabled = modifAutorise And Me.ckForceDateCreation.Checked
    Me.ckUseDtMiseFact.Enabled = modifAutorise
    Me.ckCaisseCoupDurVolailles.Enabled = modifAutorise
    ' Unticking the box hides the grid but keeps the rows already in DetailsCoupDurVolaille.
    Me.dGridDetailsCoupDurVolailles.Visible = Me.ckCaisseCoupDurVolailles.Checked
    Me.dGridDetailsCoupDurVolailles.Enabled = modifAutorise And Me.ckCaisseCoupDurVolailles.Checked

    With Me.dgwArticles
      ' Adding, deleting and editing articles all follow the same right as the other fields.
      .AllowUserToAddRows = modifAutorise
      .AllowUserToDeleteRows = modifAutorise
      .ReadOnly = Not modifAutorise
    End With

    ' Mise à jour des boutons
    Me.MajButtons()

  End Sub

  ''' <summary>
  ''' MAJ des boutons "Enregistrer" et "Annuler" suivant l'état du type cotisation.
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub MajButtons()

    ' Si le type cotisation est null, on désactive les boutons directement.
    If Me._TypeCotisation Is Nothing Then
      Me.Btn_Enregistrer.Enabled = False
      Me.Btn_Annuler.Enabled = False
      Exit Sub
    End If

    ' Validation via calcul des droits de modif/ajout 
    Dim validMAJ As Boolean = If(Me._Mode = ModeMajObjet.Ajout,
                                 Me._TypeCotisation.IsDirty And
                                 Not Me._TypeCotisation.EstUtilise And
                                 Me._TypeCotisation.IsAllowedAjout And
                                 Not Me._TypeCotisation.IsReadOnly,
                                 Me._TypeCotisation.IsDirty And
                                 Not Me._TypeCotisation.EstUtilise And
                                 Me._TypeCotisation.IsAllowedModification And
                                 Not Me._TypeCotisation.IsReadOnly)

    ' Both buttons are enabled only when the copy has unsaved changes that the user may save.
    ' Cancel is therefore unavailable when there is nothing to undo. DataStateChanged calls this
    ' again whenever the copy changes state.
    Me.Btn_Enregistrer.Enabled = validMAJ
    Me.Btn_Annuler.Enabled = validMAJ

  End Sub

  ''' <summary>
  ''' Recharge les données de la fenêtre.
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub Reload()

    'Curseur en attente
    MyBase.CursorSetHourglass()

    If Me._TypeCotisation IsNot Nothing Then

      ' A read-only type is never reloaded. The ResetCurrentItem below still refreshes the bound
      ' controls.
      If Not Me._TypeCotisation.IsReadOnly Then

        ' Rechargement de la banque de données si état différent de consultation.
        ' Désactivation des logs de modification avant de lancer le rechargement des données.
        Me._TypeCotisation.RaisePropertyChangeEvents = False
        ' Property-change events are off during the reload, so the bound controls are not updated
        ' field by field. ResetCurrentItem then refreshes them all at once.
        Me._TypeCotisation.Reload()
        Me._TypeCotisation.RaisePropertyChangeEvents = True

      End If

    End If

    ' Rechargement sans oublier la maj des affichages.
    Me.dBindTypeCotisation.ResetCurrentItem()
    ' Mise à jour de l'affichage => Revalidation d'accès aux différents users controles.
    Me.MajAffiche()

    ' Rétablissement du curseur
    MyBase.CursorSetDefaut()
  End Sub

  ''' <summary>
  ''' Sauvegarde les informations du type de cotisation dans la banque de données.
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub Save()

    If Me._TypeCotisation IsNot Nothing Then

      'Curseur en attente
      MyBase.CursorSetHourglass()

      ' Validation des saisies
      Me.dBindTypeCotisArticle.EndEdit()
      Me.dBindDetailsCoupDurVolailles.EndEdit()
      ' The article row being edited is committed before the parent, so a row added in the grid is
      ' part of Articles when the save runs.
      Me.dBindTypeCotisation.EndEdit()

      'Sauvegarde
      If Me._TypeCotisation.SaveToDatabase Then

        'Sauvegarde réalisée => Recharge les données de l'objet
        Me.Reload()

        'Déclenchement de l'évènement 'TypeCotisationUpdated'.
        If Me._Mode = ModeMajObjet.Ajout Then
          ' The event is raised after the reload, so subscribers receive the reloaded copy.
          ' Creation or Modification is decided by the mode before it switches below. If
          ' SaveToDatabase returns False, nothing is reloaded, no event is raised and the mode
          ' stays as it was.
          Me.OnTypeCotisationUpdated( _
            New TypeCotisationUpdatedEventArgs( _
              Me._TypeCotisation, _
              ActionRealiseSurObjet.Creation))
        Else
          Me.OnTypeCotisationUpdated( _
              New TypeCotisationUpdatedEventArgs( _
                Me._TypeCotisation, _
                ActionRealiseSurObjet.Modification))
        End If
        'Une fois une modif/ajout faite, la fenêtre passe en mode modification.
        Me._Mode = ModeMajObjet.Modification

      End If

      'Curseur par défaut
      MyBase.CursorSetDefaut()

    End If

  End Sub

  ''' <summary>
  ''' Vérifie si le type de cotisation a été modifié avant de recharger les données.
  ''' </summary>
  ''' <remarks></remarks>
  Private Function CheckSaveState() As GallaTor.UI.Core.UserMessageResponse


    ' The user is asked only when the copy has changes they would actually be allowed to save. In
    ' every other case the result is None, which callers treat as "do not save".
    If Me._TypeCotisation Is Nothing Then
      Return UserMessageResponse.None

    Else

      If Me._TypeCotisation.IsDirty Then

        If Me._Mode = ModeMajObjet.Ajout Then

          ' In add mode, the creation right is what counts, not the modification right.
          If Me._TypeCotisation.IsAllowedAjout And Not Me._TypeCotisation.IsReadOnly Then

            Return UserMessage.MessageQuestion( _
              MessageQuestionType.YesNo, _
              "Valider la création ?", _
              "Ce type de cotisation est sur le point d'être créé. " _
              & "Voulez-vous enregistrer cette création avant de poursuivre ?")

          End If

        Else

          If Me._TypeCotisation.IsAllowedModification And Not Me._TypeCotisation.IsReadOnly Then

            Return UserMessage.MessageQuestion( _
              MessageQuestionType.YesNo, _
              "Valider les modifications ?", _
              "Ce type de cotisation a été modififié. " _
              & "Voulez-vous enregistrer ces modifications avant de poursuivre ?")

          End If

        End If

      End If

      Return UserMessageResponse.None

    End If

  End Function
#End Region

#End Region
End Class
End Namespace
