' Manages a tiers' automatic direct-debit authorisations. Once a tiers search succeeds,
' LoadAutorisations loads and sorts the authorisations into _ColAdhPrelAuto, which the grid shows
' through dBindListeAdhPrelAuto. Creation, editing and group actions open modal dialogs, and their
' AdhesionPrelAutoUpdated event is handled by MajForm_AdhPrelAutoUpdated, which patches the
' collection. After a group dialog the whole list is reloaded, while a single edit keeps the
' patched collection. MajButtons enables actions from the two selectors and the current row,
' MajStatutPrelevement shows a full, partial or no-debit label, and printing goes through the
' injected UI worker's Publipostage, which is loaded, used and then reset.
Imports GallaTor.Objets.Core
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.UIWorkers

Namespace Forms.CompteTiers
Public NotInheritable Class TiersAdhPrelAuto
  Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

#Region "Attributes"
  ''' <summary>
  ''' Authorisations shown in the grid. ResetListe and LoadAutorisations replace the whole
  ''' collection, while the update handler and deletion patch it in place.
  ''' </summary>
  Private _ColAdhPrelAuto As AdhesionPrelAutoCollection
  ''' <summary>
  ''' Injected through the constructor. It prints both documents and tells MajButtons whether an
  ''' organisme has a template for each one.
  ''' </summary>
  Private ReadOnly _UIWorker As IAdhesionPrelevementAutomatiqueUIWorker
#End Region

#Region "Constructor"
  Public Sub New(uiWorker As IAdhesionPrelevementAutomatiqueUIWorker)
    InitializeComponent()
    _UIWorker = uiWorker
  End Sub
#End Region

#Region "Form Events"
  ''' <summary>
  ''' The form starts with an empty typed list and buttons set from the selectors. Nothing is loaded
  ''' until a tiers search succeeds.
  ''' </summary>
  Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    ResetListe()
    MajButtons()
  End Sub
  Private Sub Btn_Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Fermer.Click
    Me.Close()
  End Sub
#End Region

#Region "Button Events"
  Private Sub btnNew_Click(sender As Object, e As EventArgs) Handles btnNew.Click
    ' Both selectors must hold a value. MajButtons already disables this button otherwise, and the
    ' click checks again.
    If CtlTiers_Tiers.Tiers Is Nothing OrElse ctlOrganisme.Organisme Is Nothing Then
      Exit Sub
    End If
    ' A new authorisation starts today and covers the organisme's all-services category.
    Dim adh As New AdhesionPrelAuto(ctlOrganisme.Organisme) With {.NumeroTiers = CtlTiers_Tiers.NumeroTiers, .DateDebutAutorisation = Date.Now.Date, .CategoriePrestation = CategoriePrestation.GetCategorieToutesPrestations(ctlOrganisme.Organisme)}
    ' True makes AfficherDetail pass the other active authorisations of the same organisme to the
    ' dialog.
    AfficherDetail(adh, ModeMajObjet.Creation, True)
  End Sub
  Private Sub btnNewGroupe_Click(sender As Object, e As EventArgs) Handles btnNewGroupe.Click
    AfficherGroupe(ctlOrganisme.Organisme, CtlTiers_Tiers.Tiers, AdhPrelGroupMode.Creation)
  End Sub
  Private Sub btnNewGroupeFromModele_Click(sender As Object, e As EventArgs) Handles btnNewGroupeFromModele.Click
    '  Création groupée à partir de toutes les infos de l'autorisation actuellement sélectionnée dans la grille :
    Dim adh As AdhesionPrelAuto = TryCast(dBindListeAdhPrelAuto.Current, AdhesionPrelAuto)
    If adh IsNot Nothing Then
      AfficherGroupe(adh, AdhPrelGroupMode.CreationSurModele)
    End If
  End Sub
  Private Sub btnModifGroupe_Click(sender As Object, e As EventArgs) Handles btnModifGroupe.Click
    Dim adh As AdhesionPrelAuto = TryCast(dBindListeAdhPrelAuto.Current, AdhesionPrelAuto)
    If adh IsNot Nothing Then
      AfficherGroupe(adh, AdhPrelGroupMode.ModificationGroupe)
    End If
  End Sub
  Private Sub btnClotureGroupe_Click(sender As Object, e As EventArgs) Handles btnClotureGroupe.Click
    Dim adh As AdhesionPrelAuto = TryCast(dBindListeAdhPrelAuto.Current, AdhesionPrelAuto)
    If adh IsNot Nothing Then
      AfficherGroupe(adh, AdhPrelGroupMode.ClotureGroupe)
    End If
  End Sub
  Private Sub btnModifier_Click(sender As Object, e As EventArgs) Handles btnModifier.Click
    Dim adh As AdhesionPrelAuto = TryCast(dBindListeAdhPrelAuto.Current, AdhesionPrelAuto)
    If adh IsNot Nothing Then
      AfficherDetail(adh, ModeMajObjet.Modification, False)
    End If
  End Sub
  Private Sub btnSupprimer_Click(sender As Object, e As EventArgs) Handles btnSupprimer.Click
    Dim adh As AdhesionPrelAuto = TryCast(dBindListeAdhPrelAuto.Current, AdhesionPrelAuto)
    If adh IsNot Nothing Then
      ' An index of -1 means the row is not in _ColAdhPrelAuto, so nothing is deleted.
      Dim itemIndex As Integer = _ColAdhPrelAuto.FindObjectIndexByGuid(adh.ObjectId)
      If (itemIndex <> -1) Then
        adh.Delete()
        ' Delete only marks the object. The DataState check skips the save if the mark was not
        ' applied.
        If (adh.DataState = DataState.Deleted) Then
          ' The row leaves the collection only when the save reports success, so after a failed
          ' save it stays visible.
          If adh.SaveToDatabase() Then
            _ColAdhPrelAuto.RemoveAt(itemIndex)
            CompteElements()
          End If
          ' The reminder and the button refresh run after every save attempt on a Deleted object,
          ' whether or not the save succeeded.
          AvertissementBellemex()
          MajButtons()
        End If
      End If
    End If
  End Sub
  Private Sub btnPrintAdhesionPrelAuto_Click(sender As Object, e As EventArgs) Handles btnPrintAdhesionPrelAuto.Click
    If CtlTiers_Tiers.Tiers Is Nothing OrElse ctlOrganisme.Organisme Is Nothing Then
      Exit Sub
    End If
    Dim tiers As Lordaren.InterServices.Objets.Tiers = CtlTiers_Tiers.Tiers
    Dim orga As Lordaren.InterServices.Objets.Organisme = ctlOrganisme.Organisme
    ' Loads the adhesion template for the current year. Publipostage stays Nothing when the
    ' organisme has none, which the check below catches.
    _UIWorker.LoadPublipostageAdhesionPrelAuto(tiers, GallaTor.Objets.References.Annee.CurrentAnnee, orga)
    If _UIWorker.Publipostage Is Nothing Then
      GallaTor.UI.Core.UserMessage.MessageWarning("Document non défini !", "Aucun modèle de document d'adhésion au prélèvement automatique n'est disponible pour l'organisme sélectionné.")
      Exit Sub
    End If
    ' Base-form events are wired only for the length of the print. The worker is then reset, which
    ' clears Publipostage before the next load.
    ConnectBaseFormEvents(_UIWorker.Publipostage)
    _UIWorker.AjouterElement(tiers)
    _UIWorker.Print()
    DisconnectBaseFormEvents(_UIWorker.Publipostage)
    _UIWorker.ResetPublipostage()
  End Sub
  Private Sub btnPrintAvenantPrelAuto_Click(sender As Object, e As EventArgs) Handles btnPrintAvenantPrelAuto.Click
    Dim adh As AdhesionPrelAuto = TryCast(dBindListeAdhPrelAuto.Current, AdhesionPrelAuto)
    If adh Is Nothing Then
      Exit Sub
    End If
    ' Unlike the adhesion print, this one uses the selected row and the row's own organisme, not
    ' the organisme selector.
    _UIWorker.LoadPublipostageAvenantPrelAuto(adh, GallaTor.Objets.References.Annee.CurrentAnnee, adh.Organisme)
    If _UIWorker.Publipostage Is Nothing Then
      GallaTor.UI.Core.UserMessage.MessageWarning("Document non défini !", "Aucun modèle de d'avenant à l'adhésion au prélèvement automatique n'est disponible pour l'organisme sélectionné.")
      Exit Sub
    End If
    ConnectBaseFormEvents(_UIWorker.Publipostage)
    _UIWorker.AjouterElement(adh)
    _UIWorker.Print()
    DisconnectBaseFormEvents(_UIWorker.Publipostage)
    _UIWorker.ResetPublipostage()
  End Sub
  Private Sub btnPasserToutesOptions_Click(sender As Object, e As EventArgs) Handles btnPasserToutesOptions.Click
    Dim adh As AdhesionPrelAuto = TryCast(dBindListeAdhPrelAuto.Current, AdhesionPrelAuto)
    ' Runs only when the row is not already all-services and that category exists for its
    ' organisme, the same test MajButtons uses to enable the button.
    If adh IsNot Nothing AndAlso Not CategoriePrestation.IsToutesPrestations(adh.CategoriePrestation) AndAlso CategoriePrestation.CategorieToutesPrestationsExists(adh.Organisme) Then
      ' Only the organisme, tiers number and bank details are copied. The copy starts today and may
      ' close the other active authorisations.
      Dim newAdh As New AdhesionPrelAuto(adh.Organisme) With {.NumeroTiers = adh.NumeroTiers}
      newAdh.CategoriePrestation = CategoriePrestation.GetCategorieToutesPrestations(adh.Organisme)
      newAdh.CodeBanque = adh.CodeBanque
      newAdh.CodeGuichet = adh.CodeGuichet
      newAdh.NumCompte = adh.NumCompte
      newAdh.CleRib = adh.CleRib
      newAdh.NomBanque = adh.NomBanque
      newAdh.Iban = adh.Iban
      newAdh.Bic = adh.Bic
      newAdh.DateDebutAutorisation = Date.Now.Date
      AfficherDetail(newAdh, ModeMajObjet.Creation, True)
    End If
  End Sub
#End Region

#Region "Edition Datas"
  ''' <summary>
  ''' Called by both dialogs. A creation is added only if its ObjectId is not already listed, and a
  ''' modification replaces the listed object at its index. A creation already listed, or a
  ''' modification not listed, returns early and leaves the collection as is. Any other action goes
  ''' straight to deselection and recount.
  ''' </summary>
  Private Sub MajForm_AdhPrelAutoUpdated(ByVal sender As Object, ByVal e As AdhesionPrelAutoUpdatedEventArgs)
    If (_ColAdhPrelAuto Is Nothing OrElse e.CurrentAdhesionPrelAuto Is Nothing) Then Exit Sub
    ' The reminder comes before the duplicate checks, so it appears even when the collection is
    ' left unchanged.
    AvertissementBellemex()
    Dim index As Integer = _ColAdhPrelAuto.FindObjectIndexByGuid(e.CurrentAdhesionPrelAuto.ObjectId)
    If (e.Action = ActionRealiseSurObjet.Creation) Then
      If (index <> -1) Then Exit Sub
      _ColAdhPrelAuto.Add(e.CurrentAdhesionPrelAuto)
    ElseIf (e.Action = ActionRealiseSurObjet.Modification) Then
      If (index = -1) Then Exit Sub
      _ColAdhPrelAuto(index) = e.CurrentAdhesionPrelAuto
    End If

    _ColAdhPrelAuto.SelectNone()
    CompteElements()
  End Sub
  Private Shared Sub AvertissementBellemex()
    ' Vérif spécificité "BELLEMEX", à partir d'une date donnée :
    Dim dDateBellemex As Date? = Lordaren.InterServices.Objets.RefParamDivers.GetDateParam("DT_INIT_PREL_BELLEMEX")
    ' Example: a parameter date earlier than now shows the warning with that date in short format.
    ' A future date or a missing parameter shows nothing.
    If (dDateBellemex.HasValue AndAlso dDateBellemex.Value < Date.Now) Then
      GallaTor.UI.Core.UserMessage.MessageWarning("Pensez à mettre également BELLEMEX à jour !", "Compte-tenu de la mise à jour que vous venez de réaliser pour ce tiers, veuillez-vous assurer de mettre également à jour l'indicateur de prélèvement automatique dans la fiche 'Entreprise' de ce tiers au niveau d'BELLEMEX. En effet, depuis le {0} et l'initialisation des prélèvements dans BELLEMEX, il est impératif de garder les données de prélèvement automatique en cohérence entre Gest'IPG et BELLEMEX.", dDateBellemex.Value.ToShortDateString())
    End If
  End Sub
#End Region

#Region "Form Properties"
  ''' <summary>
  ''' The status text always shows a count, with 0 when the collection is Nothing or empty, and the
  ''' debit-status labels are refreshed at the same time.
  ''' </summary>
  Protected Overrides Sub OnCompteElements(ByVal e As EventArgs)
    MyBase.OnCompteElements(e)
    If _ColAdhPrelAuto Is Nothing OrElse _ColAdhPrelAuto.Count = 0 Then
      StatusSetInfo(GallaTor.UI.Core.FormIcons.Information, "Nb d'autorisations : {0}", 0)
    Else
      StatusSetInfo(GallaTor.UI.Core.FormIcons.Information, "Nb d'autorisations : {0}", _ColAdhPrelAuto.Count)
    End If
    MajStatutPrelevement()
  End Sub
#End Region

#Region "Method - Private"
  ''' <summary>
  ''' The handler is detached before the dialog is disposed. After the dialog closes, the list is
  ''' reloaded from the store, whatever the handler has already patched.
  ''' </summary>
  Private Sub AfficherGroupe(ByVal adh As AdhesionPrelAuto, ByVal mode As AdhPrelGroupMode)
    If adh Is Nothing Then Exit Sub
    Using _MajAdhPrelAuto As New SaisieMasseAdhPrelAuto(adh, mode)
      AddHandler _MajAdhPrelAuto.AdhesionPrelAutoUpdated, AddressOf MajForm_AdhPrelAutoUpdated
      _MajAdhPrelAuto.ShowDialog(GallaTor.Winforms.Core.InitialFormPosition.CenterParent)
      RemoveHandler _MajAdhPrelAuto.AdhesionPrelAutoUpdated, AddressOf MajForm_AdhPrelAutoUpdated
    End Using
    LoadAutorisations()
  End Sub
  ''' <summary>
  ''' Same flow for a group creation from the selected organisme and tiers. If either is missing, no
  ''' dialog opens.
  ''' </summary>
  Private Sub AfficherGroupe(ByVal orga As Lordaren.InterServices.Objets.Organisme, ByVal ti As Lordaren.InterServices.Objets.Tiers, ByVal mode As AdhPrelGroupMode)
    If orga Is Nothing OrElse ti Is Nothing Then Exit Sub
    Using _MajAdhPrelAuto As New SaisieMasseAdhPrelAuto(orga, ti, mode)
      AddHandler _MajAdhPrelAuto.AdhesionPrelAutoUpdated, AddressOf MajForm_AdhPrelAutoUpdated
      _MajAdhPrelAuto.ShowDialog(GallaTor.Winforms.Core.InitialFormPosition.CenterParent)
      RemoveHandler _MajAdhPrelAuto.AdhesionPrelAutoUpdated, AddressOf MajForm_AdhPrelAutoUpdated
    End Using
    LoadAutorisations()
  End Sub
  ''' <summary>
  ''' Single-record dialog. The list is not reloaded afterwards, so changes reach the grid only
  ''' through MajForm_AdhPrelAutoUpdated.
  ''' </summary>
  Private Sub AfficherDetail(ByVal adh As AdhesionPrelAuto, ByVal mode As ModeMajObjet, ByVal bCloseOtherAutorisation As Boolean)
    If adh Is Nothing OrElse CtlTiers_Tiers.Tiers Is Nothing Then Exit Sub
    Dim colOtherAutorisations As AdhesionPrelAutoCollection = Nothing
    If bCloseOtherAutorisation Then
      ' The organisme is compared by reference with Is, and adh itself is left out. Example: if
      ' the list holds three authorisations of the same organisme and two are active, a new adh
      ' receives both active ones. When the flag is False the dialog receives Nothing.
      colOtherAutorisations = AdhesionPrelAutoCollection.NewInstance(_ColAdhPrelAuto.Where(Function(ByVal aut As AdhesionPrelAuto) aut.EstActif And aut.ObjectId <> adh.ObjectId And aut.Organisme Is adh.Organisme))
    End If
    Using _MajAdhPrelAuto As New MajAdhPrelAuto(adh, CtlTiers_Tiers.Tiers, mode, colOtherAutorisations)
      AddHandler _MajAdhPrelAuto.AdhesionPrelAutoUpdated, AddressOf MajForm_AdhPrelAutoUpdated
      _MajAdhPrelAuto.ShowDialog(GallaTor.Winforms.Core.InitialFormPosition.CenterParent)
      RemoveHandler _MajAdhPrelAuto.AdhesionPrelAutoUpdated, AddressOf MajForm_AdhPrelAutoUpdated
    End Using
    MajButtons()
  End Sub
  ''' <summary>
  ''' Binding to the type gives the grid its columns with no rows. The new empty collection is not
  ''' bound, so the grid stays empty until LoadAutorisations binds a loaded one.
  ''' </summary>
  Private Sub ResetListe()
    ' Mise à jour de la table
    dBindListeAdhPrelAuto.DataSource = GetType(AdhesionPrelAuto)
    ' R.A.Z de la collection
    _ColAdhPrelAuto = AdhesionPrelAutoCollection.NewInstance()
    MajStatutPrelevement()
  End Sub
  ''' <summary>
  ''' Creation and the adhesion print need both selectors. Row actions need a current grid row. The
  ''' avenant print and the all-services switch also depend on the row's organisme and category.
  ''' </summary>
  Private Sub MajButtons()
    If CtlTiers_Tiers.Tiers IsNot Nothing And ctlOrganisme.Organisme IsNot Nothing Then
      btnNew.Enabled = True
      btnNewGroupe.Enabled = True
      btnPrintAdhesionPrelAuto.Enabled = _UIWorker.HasAdhesionPrelAuto(ctlOrganisme.Organisme)
    Else
      btnNew.Enabled = False
      btnNewGroupe.Enabled = False
      btnPrintAdhesionPrelAuto.Enabled = False
    End If
    Dim adh As AdhesionPrelAuto = TryCast(dBindListeAdhPrelAuto.Current, AdhesionPrelAuto)
    If adh Is Nothing Then
      btnModifier.Enabled = False
      btnSupprimer.Enabled = False

      btnModifGroupe.Enabled = False
      btnNewGroupeFromModele.Enabled = False
      btnClotureGroupe.Enabled = False

      btnPrintAvenantPrelAuto.Enabled = False

      btnPasserToutesOptions.Enabled = False
    Else
      btnModifier.Enabled = True
      btnSupprimer.Enabled = True

      btnModifGroupe.Enabled = True
      btnNewGroupeFromModele.Enabled = True
      btnClotureGroupe.Enabled = True

      btnPrintAvenantPrelAuto.Enabled = _UIWorker.HasAvenantPrelAuto(adh.Organisme)

      btnPasserToutesOptions.Enabled = CategoriePrestation.CategorieToutesPrestationsExists(adh.Organisme) AndAlso Not CategoriePrestation.IsToutesPrestations(adh.CategoriePrestation)
    End If
  End Sub
  ''' <summary>
  ''' Without a tiers the list is reset. Otherwise a Nothing result from Load is treated as an empty
  ''' collection.
  ''' </summary>
  Private Sub LoadAutorisations()
    If CtlTiers_Tiers.Tiers Is Nothing Then
      ResetListe()
      Exit Sub
    End If
    Dim tmpCol As AdhesionPrelAutoCollection = AdhesionPrelAutoCollection.Load(CtlTiers_Tiers.Tiers)
    If tmpCol Is Nothing Then tmpCol = AdhesionPrelAutoCollection.NewInstance()
    ' Tri des données suivant les règles d'affichage :
    Dim qry = From adh In tmpCol Select adh Order By adh.DateDebutAutorisation Descending, adh.DateFinAutorisation Descending, adh.CodeOrganisme, adh.CodeCategoriePrestation
    ' Remise des données triées dans une nouvelle collection :
    Dim finalCol As AdhesionPrelAutoCollection = AdhesionPrelAutoCollection.NewInstance()
    ' Example of the order built above: two authorisations starting on the same date are listed
    ' with the later end date first, then by organisme code, then by category code.
    finalCol.Fill(True, False, qry)
    ' Affichage final :
    _ColAdhPrelAuto = finalCol
    ' The grid is bound only after _ColAdhPrelAuto is replaced, so the handler and deletion patch
    ' the same collection the grid shows.
    dBindListeAdhPrelAuto.DataSource = _ColAdhPrelAuto
    MajButtons()
    MajStatutPrelevement()
    CompteElements()
  End Sub
  ''' <summary>
  ''' Shows full when the tiers has a count above zero for the organisme's all-services category at
  ''' the current time. Otherwise it shows partial when the counts summed over the organisme's
  ''' categories are above zero, and none in every other case. Example: an all-services count of 0
  ''' and category counts of 0 and 2 give a sum of 2, so the partial label is shown.
  ''' </summary>
  Private Sub MajStatutPrelevement()
    Dim tiers As Lordaren.InterServices.Objets.Tiers = CtlTiers_Tiers.Tiers
    Dim orga As Lordaren.InterServices.Objets.Organisme = ctlOrganisme.Organisme
    ' Without both selections, all three labels are hidden.
    If tiers Is Nothing Or orga Is Nothing Then
      lblPrelFull.Visible = False
      lblPrelPartiel.Visible = False
      lblPrelNo.Visible = False
      Exit Sub
    End If
    ' check si prélèvement auto total :
    If AdhesionPrelAuto.GetCount(tiers.NumeroTiers, CategoriePrestation.GetCategorieToutesPrestations(orga), Date.Now, True) > 0 Then
      lblPrelFull.Visible = True
      lblPrelPartiel.Visible = False
      lblPrelNo.Visible = False
      Exit Sub
    End If
    ' Check si prélèvement partiel :
    Dim iNb As Integer = 0
    Dim colCategoriePrest As CategoriePrestationCollection = CategoriePrestationCollection.Load(orga, False)
    For Each catPrest As CategoriePrestation In colCategoriePrest
      iNb += AdhesionPrelAuto.GetCount(tiers.NumeroTiers, catPrest, Date.Now, True)
    Next
    If iNb > 0 Then
      lblPrelFull.Visible = False
      lblPrelPartiel.Visible = True
      lblPrelNo.Visible = False
      Exit Sub
    End If
    ' Aucun prélèvement :
    lblPrelFull.Visible = False
    lblPrelPartiel.Visible = False
    lblPrelNo.Visible = True
  End Sub
#End Region

#Region "Datas' Events"
  ''' <summary>
  ''' The current row drives which row actions are enabled.
  ''' </summary>
  Private Sub dBindListeAdhPrelAuto_CurrentChanged(sender As Object, e As EventArgs) Handles dBindListeAdhPrelAuto.CurrentChanged
    MajButtons()
  End Sub
#End Region

#Region "Tiers Selector Events"
  ''' <summary>
  ''' A new search empties the list.
  ''' </summary>
  Private Sub CtlTiers_Tiers_NouvelleRecherche(sender As Object, e As EventArgs) Handles CtlTiers_Tiers.NouvelleRecherche
    ResetListe()
  End Sub
  ''' <summary>
  ''' A failed search also empties the list.
  ''' </summary>
  Private Sub CtlTiers_Tiers_RechercheNonTrouve(sender As Object, e As EventArgs) Handles CtlTiers_Tiers.RechercheNonTrouve
    ResetListe()
  End Sub
  ''' <summary>
  ''' Only a found tiers triggers loading.
  ''' </summary>
  Private Sub CtlTiers_Tiers_RechercheTrouve(sender As Object, e As EventArgs) Handles CtlTiers_Tiers.RechercheTrouve
    LoadAutorisations()
  End Sub
#End Region

#Region "Orga Selector Events"
  ''' <summary>
  ''' Changing the organisme refreshes only the status labels. The list is not reloaded and the
  ''' buttons are not refreshed here.
  ''' </summary>
  Private Sub ctlOrganisme_OrganismeChanged(sender As Object, e As EventArgs) Handles ctlOrganisme.OrganismeChanged
    MajStatutPrelevement()
  End Sub
#End Region

#Region "Grid Events"
  Private Sub dGrid_AdhPrelAuto_CellDoubleClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dGrid_AdhPrelAuto.CellDoubleClick
    ' DirectCast of an empty Current gives Nothing, which AfficherDetail ignores.
    AfficherDetail(DirectCast(dBindListeAdhPrelAuto.Current, AdhesionPrelAuto), ModeMajObjet.Modification, False)
  End Sub
#End Region

End Class
End Namespace
