' Shows one invoice split into sections picked from ListBox_Rubriques, each backed by a panel
' docked inside HeadGrp_Main and tagged with its ListItemType. The constructor binds the object
' returned by fact.Copy() to dBindFacture and draws the form. MajAffiche rebuilds the section list
' from the invoice's state and then refreshes every panel; MajPanels shows the panel whose tag
' matches the selected section. The invoice's DataStateChanged event keeps the save and cancel
' buttons in step with IsDirty. Save, Reload and CheckSaveState persist or discard edits and raise
' FactureUpdated, while the edition buttons act on the current row of dBindEditions.
Imports Lordaren.Facturation.Editions.FacturationEdition

Imports GallaTor.Extensions
Imports GallaTor.Windows
Imports GallaTor.Windows.Forms
Imports GallaTor.Objets.Core
Imports GallaTor.UI.Core
Imports Lordaren.Krypton.Windows

Namespace Forms
Partial Public NotInheritable Class MajFacture

    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

    Implements CompteTiers.IMajFactureForm

#Region " Windows Form Designer generated code "

    Private WithEvents btnImprDetailTitre As ComponentFactory.Krypton.Toolkit.KryptonButton
#End Region

    ''' <summary>
    ''' Raises FactureUpdated with this form as sender; the cancel button and a successful Save both
    ''' go through here.
    ''' </summary>
    Private Sub OnFactureUpdated(e As Objets.FactureUpdatedEventArgs)
        RaiseEvent FactureUpdated(Me, e)
    End Sub

    ''' <summary>
    ''' Only the designer may use this constructor: at run time it builds the controls and then
    ''' throws, so every real caller must pass an invoice and a UI worker.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        If Not DesignMode Then
            Throw New InvalidOperationException("L'appel New() n'est valide qu'en mode Design. Utilisez la surcharge New(<Facture>).")
        End If
    End Sub

    ''' <summary>
    ''' Both arguments are checked before anything else. When display is not allowed, a message is
    ''' shown, InternalShowFormAllowed is cleared and the constructor returns before binding, so
    ''' _Facture stays Nothing; each Maj* method below tests for Nothing for this reason.
    ''' </summary>
    Public Sub New(fact As Objets.Facture, uiWorker As Facturation.UIWorkers.IEditionFactureUIWorker)
        InitializeComponent()

        ' === Assertions ===
        If fact Is Nothing Then Throw New ArgumentNullException("fact")
        If uiWorker Is Nothing Then Throw New ArgumentNullException("uiWorker")
        _UIWorker = uiWorker
        ' === St Exceptions ===

        If Not (fact.IsAllowedAffichage) Then
            UserMessage.MessageCritical("Impossible de visualiser cette facture !",
                                            "La facture ne peut pas être visualisée car vous n'y êtes pas autorisé !")
            InternalShowFormAllowed = False
            Exit Sub
        End If

        ucMajPaiement.Reset()

        _Facture = fact.Copy()
        ' The Guid returned here is kept and handed back to UnlockDataStateValue once binding and
        ' the three refresh calls are done, so all of that work runs between the lock and unlock
        ' pair.
        Dim curState As Guid = _Facture.LockDateStateValue()
        dBindFacture.DataSource = _Facture

        ' False means only the values changed, not the list schema, so bound controls reread the
        ' new data source.
        dBindFacture.ResetBindings(False)
        ' BanniereTitre serves as a format string whose {0} receives the invoice number.
        BanniereTitre = BanniereTitre.ToFormatInvariant(_Facture.IdFacture)

        ' The order matters: MajAffiche builds the sections and panels first, then the edition
        ' buttons, then the save/cancel enabled state.
        MajAffiche()
        MajBoutons_Editions()
        MajButtons()
        _Facture.UnlockDataStateValue(curState)

    End Sub

#Region " Constantes "

    ' ListItemType and ItemInfo stand in MajFacture.EditionsPaiements.vb.

#End Region

    ' === Data Properties ===
    Private WithEvents _Facture As Objets.Facture
    ' ======================= 

    ' ==== UI Properties ====
    ' ==== SE UI Properties ====

    Public Property LectureSeule As Boolean = False Implements CompteTiers.IMajFactureForm.LectureSeule

#Region " private UI "

#Region " Format de l'affichage "

    ''' <summary>
    ''' Each of the six panels is moved into HeadGrp_Main.Panel, hidden, docked to fill it and
    ''' tagged with its ListItemType. MajPanels matches these tags against the selected item's
    ''' ItemInfo.Type, so a panel without a tag here could never be shown.
    ''' </summary>
    Private Sub For_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        If Not (Me.DesignMode) Then
            With Me.Pan_SuiviFacture
                .Visible = False
                Me.HeadGrp_Main.Panel.Controls.Add(Pan_SuiviFacture)
                .Location = New Drawing.Point(0, 0)
                .Dock = System.Windows.Forms.DockStyle.Fill
                .Tag = ListItemType.SuiviFacture
            End With

            With Me.Pan_Destinataire
                .Visible = False
                Me.HeadGrp_Main.Panel.Controls.Add(Pan_Destinataire)
                .Location = New Drawing.Point(0, 0)
                .Dock = System.Windows.Forms.DockStyle.Fill
                .Tag = ListItemType.Destinataire
            End With

            With Me.Pan_DetailArticles
                .Visible = False
                Me.HeadGrp_Main.Panel.Controls.Add(Pan_DetailArticles)
                .Location = New Drawing.Point(0, 0)
                .Dock = System.Windows.Forms.DockStyle.Fill
                .Tag = ListItemType.DetailArticle
            End With

            With Me.Pan_Editions
                .Visible = False
                Me.HeadGrp_Main.Panel.Controls.Add(Pan_Editions)
                .Location = New Drawing.Point(0, 0)
                .Dock = System.Windows.Forms.DockStyle.Fill
                .Tag = ListItemType.Editions
            End With

            With Me.Pan_SuiviPaiement
                .Visible = False
                Me.HeadGrp_Main.Panel.Controls.Add(Pan_SuiviPaiement)
                .Location = New Drawing.Point(0, 0)
                .Dock = System.Windows.Forms.DockStyle.Fill
                .Tag = ListItemType.SuiviPaiement
            End With

            With Me.Pan_Diminutions
                .Visible = False
                Me.HeadGrp_Main.Panel.Controls.Add(Pan_Diminutions)
                .Location = New Drawing.Point(0, 0)
                .Dock = System.Windows.Forms.DockStyle.Fill
                .Tag = ListItemType.Diminution
            End With

            Me.Size = New Drawing.Size(791, 570)

            ' === Affichage ===
            If ListBox_Rubriques.Items.Count > 0 Then
                ' Setting SelectedIndex raises SelectedIndexChanged only if the index actually
                ' changes. The explicit MajPanels call covers the case where index 0 was already
                ' selected and no event fires.
                ListBox_Rubriques.SelectedIndex = 0
                MajPanels()
            End If
        End If
    End Sub

#End Region

#Region " Gestion des boutons "

    ''' <summary>
    ''' Before closing, a dirty invoice is either saved or reloaded, depending on the user's answer
    ''' in CheckSaveState.
    ''' </summary>
    Private Sub Btn_Fermer_Click(sender As System.Object, e As System.EventArgs) Handles Btn_Fermer.Click
        CheckSaveState()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Discards edits by reloading, then notifies listeners with Modifie even though nothing was
    ''' written.
    ''' </summary>
    Private Sub Btn_Annuler_Click(sender As System.Object, e As System.EventArgs) Handles Btn_Annuler.Click
        Reload()
        OnFactureUpdated(New Objets.FactureUpdatedEventArgs(_Facture, ActionRealiseSurObjet.Modifie))
    End Sub

    Private Sub Btn_Enregistrer_Click(sender As System.Object, e As System.EventArgs) Handles Btn_Enregistrer.Click
        Save()
    End Sub

#End Region

#Region " Gestion des rubriques & panels "

    ''' <summary>
    ''' When nothing is selected, all panels are hidden and the header is cleared. Otherwise only
    ''' the panel whose Tag equals the selected ItemInfo.Type is visible, and the header shows that
    ''' item's text, image and description. Every control in HeadGrp_Main.Panel is cast to
    ''' KryptonPanel, so adding any other control type there makes this method throw.
    ''' </summary>
    Private Sub MajPanels()
        Dim selectedItem As ComponentFactory.Krypton.Toolkit.KryptonListItem
        selectedItem = CType(Me.ListBox_Rubriques.SelectedItem, ComponentFactory.Krypton.Toolkit.KryptonListItem)

        If selectedItem Is Nothing Then
            For Each p As Control In HeadGrp_Main.Panel.Controls
                If DirectCast(p, ComponentFactory.Krypton.Toolkit.KryptonPanel).Visible Then
                    DirectCast(p, ComponentFactory.Krypton.Toolkit.KryptonPanel).Visible = False
                End If
            Next
            With HeadGrp_Main
                .ValuesPrimary.Heading = String.Empty
                .ValuesPrimary.Image = Nothing
                .ValuesSecondary.Heading = String.Empty
            End With
        Else
            Dim itItem As ItemInfo
            itItem = DirectCast(selectedItem.Tag, ItemInfo)

            For Each p As Control In HeadGrp_Main.Panel.Controls
                ' The Tag set in For_Load is compared as an integer with the enum value stored in
                ' the list item.
                If CInt(DirectCast(p, ComponentFactory.Krypton.Toolkit.KryptonPanel).Tag) = itItem.Type Then
                    If Not DirectCast(p, ComponentFactory.Krypton.Toolkit.KryptonPanel).Visible Then
                        DirectCast(p, ComponentFactory.Krypton.Toolkit.KryptonPanel).Visible = True
                    End If
                Else
                    If DirectCast(p, ComponentFactory.Krypton.Toolkit.KryptonPanel).Visible Then
                        DirectCast(p, ComponentFactory.Krypton.Toolkit.KryptonPanel).Visible = False
                    End If
                End If
            Next

            With HeadGrp_Main
                .ValuesPrimary.Heading = selectedItem.ShortText
                ' The image index is the same enum value, which keeps the header icon in line with
                ' the list icon set in MajRubrique.
                .ValuesPrimary.Image = Me.ImageList1.Images(itItem.Type)
                .ValuesSecondary.Heading = itItem.Description
            End With
        End If

    End Sub

    ''' <summary>
    ''' Makes the list contain an entry for eType exactly when bVisible is True. An existing entry
    ''' keeps its text and is only removed when bVisible is False. A missing entry is created only
    ''' when bVisible is True.
    ''' </summary>
    Private Sub MajRubrique(ByVal shortText As String, ByVal description As String, ByVal eType As ListItemType, ByVal bVisible As Boolean)
        Dim itItem As ItemInfo
        For Each lbItem As ComponentFactory.Krypton.Toolkit.KryptonListItem In ListBox_Rubriques.Items
            itItem = DirectCast(lbItem.Tag, ItemInfo)
            If itItem.Type = eType Then
                If Not bVisible Then
                    ' Removing an item inside For Each is only workable because Exit Sub follows
                    ' at once, so the loop never advances over the changed collection.
                    ListBox_Rubriques.Items.Remove(lbItem)
                End If
                Exit Sub
            End If
        Next

        If bVisible Then
            Dim NewItem As New ComponentFactory.Krypton.Toolkit.KryptonListItem
            itItem.Type = eType
            itItem.Description = description
            NewItem.ShortText = shortText
            ' The image index is the enum value (0 to 5), one image of ImageList1 each.
            NewItem.Image = ImageList1.Images(eType)
            NewItem.Tag = itItem
            ' The enum value is used as the target position. If eType is 4 and only 3 items exist,
            ' Count < 4 and the item is appended at index 3. With 5 items it is inserted at index
            ' 4, and with exactly 4 items Insert at index 4 also appends.
            If ListBox_Rubriques.Items.Count < eType Then
                ListBox_Rubriques.Items.Add(NewItem)
            Else
                ListBox_Rubriques.Items.Insert(eType, NewItem)
            End If
        End If
    End Sub

#End Region

#Region "Affichage: Entête"

    ''' <summary>
    ''' Does nothing while _Facture is Nothing, which is the case after a refused display in the
    ''' constructor.
    ''' </summary>
    Private Sub MajAffiche()
        If Not _Facture Is Nothing Then
            ' === Affichage des erreurs & boutons ===
            Btn_Enregistrer.Visible = (_Facture.IsAllowedModification And Not _Facture.IsReadOnly And Not LectureSeule)
            Btn_Annuler.Visible = (_Facture.IsAllowedModification And Not _Facture.IsReadOnly And Not LectureSeule)
            Pan_AvertModifInterdite.Visible = Not (_Facture.IsAllowedModification) And Not _Facture.IsReadOnly And Not LectureSeule

            ' The warning text names the organisme's short label as the missing right. It is
            ' filled whether or not LectureSeule hides the panel.
            If Not _Facture.IsAllowedModification AndAlso Not _Facture.IsReadOnly Then
                Dim MsgError As String
                MsgError = "ATTENTION : Cette facture n'est pas modifiable car vous ne disposez pas de droits de type <{0}>"
                Lbl_Avertissement.Text = MsgError.ToFormatInvariant(_Facture.Organisme.LibelleCourt)
            End If
            ' =======================================

            ' === AJOUDT DES RUBRIQUES ===
            MajRubrique("Suivi de la facture", "Informations générales de suivi de la facture", ListItemType.SuiviFacture, True)
            MajRubrique("Destinataire", "Destinataire de la facture", ListItemType.Destinataire, True)
            MajRubrique("Detail des prestations", "Détail des prestations de la facture", ListItemType.DetailArticle, True)
            ' And binds tighter than Or here, so the rule is (HasComplementCotisation And
            ' EstMiseFacturation) Or HasCommande. An invoice with a command that has not been put
            ' into billing still gets the Editions section.
            MajRubrique("Editions", "Liste des éditions rattachées à la facture", ListItemType.Editions, _Facture.HasComplementCotisation And _Facture.EstMiseFacturation Or _Facture.HasCommande)
            MajRubrique("Suivi du paiement", "Suivi des paiements relatifs à cette facture", ListItemType.SuiviPaiement, _Facture.EstMiseFacturation)
            MajRubrique("Diminutions", "Suivi des diminutions de recettes ralatives à cette facture", ListItemType.Diminution, _Facture.HasTitre)

            ' === Affichage des Panels ===
            MajPanels()

            ' === Affiche Panel Suivi Facture ===
            MajAffiche_SuiviFacture()

            ' === Affiche Panel Destinataire ===
            MajAffiche_Destinataire()

            ' === Articles ===
            MajAffiche_Articles()

            ' === Editions ===
            MajAffiche_Editions()

            ' === Affiche Panel Suivi paiements ===
            MajAffiche_Paiements()

            ' === Affiche Panel diminutions ===
            MajAffiche_Diminutions()

            ' === St Affichage ===
        End If
    End Sub

    ''' <summary>
    ''' Save and cancel are enabled only while the invoice has unsaved changes. DataStateChanged
    ''' calls this method again whenever that state moves.
    ''' </summary>
    Private Sub MajButtons()
        If _Facture Is Nothing Then
            Btn_Enregistrer.Enabled = False
            Btn_Annuler.Enabled = False
        Else
            Btn_Enregistrer.Enabled = _Facture.IsDirty
            Btn_Annuler.Enabled = _Facture.IsDirty
        End If
    End Sub

    ''' <summary>
    ''' Property-change notification is off during Reload and restored after it. The binding is then
    ''' refreshed once with ResetCurrentItem, and MajAffiche recomputes the sections, since the
    ''' reloaded state can add or remove them.
    ''' </summary>
    Private Sub Reload()
        If Not _Facture Is Nothing Then
            _Facture.RaisePropertyChangeEvents = False
            _Facture.Reload()
            _Facture.RaisePropertyChangeEvents = True
        End If

        ucMajPaiement.Reset()

        dBindFacture.ResetCurrentItem()
        MajAffiche()
    End Sub

    ''' <summary>
    ''' Only a successful SaveToDatabase leads to a reload and a Modification notification. On
    ''' failure the edits stay in the object and the buttons keep their state.
    ''' </summary>
    Private Sub Save()
        If Not _Facture Is Nothing Then
            If _Facture.SaveToDatabase() Then
                Reload()
                OnFactureUpdated(New Objets.FactureUpdatedEventArgs(_Facture, ActionRealiseSurObjet.Modification))
            End If
        End If
    End Sub

    ''' <summary>
    ''' The question is asked only for a dirty invoice that the user may modify and that is not
    ''' read-only. Yes saves, No reloads and so drops the edits.
    ''' </summary>
    Private Sub CheckSaveState()
        If Not _Facture Is Nothing Then
            If _Facture.IsDirty AndAlso (_Facture.IsAllowedModification And Not _Facture.IsReadOnly) Then
                If UserMessage.MessageQuestion(MessageQuestionType.YesNo, "Valider les modifications ?", "Cette facture a été modififiée. Voulez-vous enregistrer ces modifications avant de poursuivre ?") = UserMessageResponse.Yes Then
                    Save()
                Else
                    Reload()
                End If
            End If
        End If

    End Sub

    Private Sub ListBox_Rubriques_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ListBox_Rubriques.SelectedIndexChanged
        MajPanels()
    End Sub

    ''' <summary>
    ''' Needs _Facture declared WithEvents, which is why the field is rebound only through the
    ''' constructor.
    ''' </summary>
    Private Sub _Facture_DataStateChanged(sender As Object, e As DataStateChangedEventArgs) Handles _Facture.DataStateChanged
        MajButtons()
    End Sub

#End Region

    ' === List Grid ===
#Region " Grid View "
#End Region
    ' === St List Grid ===

#Region "Affichage - Panel Suivi Facture"

    ''' <summary>
    ''' Each flag is read once. The value date becomes read-only as soon as any later step exists:
    ''' billing request, payment batch, payment, title, cancellation, command or cotisation
    ''' complement.
    ''' </summary>
    Private Sub MajAffiche_SuiviFacture()
        If Not _Facture Is Nothing Then
            ' ===== PROPRIETES DES VARIABLES =====
            Dim bHasCommande As Boolean = _Facture.HasCommande
            Dim bHasComplementCotisation As Boolean = _Facture.HasComplementCotisation
            Dim bHasDtMiseEnFact As Boolean = _Facture.EstMiseFacturation
            Dim bHasNumDemFact As Boolean = _Facture.HasDemandeFacturation
            Dim bHasTitre As Boolean = _Facture.HasTitre
            Dim bHasLotPaiement As Boolean = _Facture.HasLotPaiements
            Dim bHasPaiement As Boolean = _Facture.HasPaiements
            Dim bHasRelanceCompta As Boolean = _Facture.HasRelanceCompta
            Dim bHasDtPrelèvement As Boolean = _Facture.DemandeFacturationEstPrelevement
            Dim bHasRejetPrélèvement As Boolean = _Facture.HasIncidentPaiement
            Dim bHasDtAnnulation As Boolean = _Facture.Annule


            ' ===== AFFICHAGE DES CONTROLES =====
            Me.DtPick_Valeur.ReadOnly = bHasNumDemFact Or bHasLotPaiement Or bHasPaiement Or bHasTitre Or bHasDtAnnulation Or bHasCommande Or bHasComplementCotisation
            Me.Txt_Commande.Visible = bHasCommande
            Me.txtCotisation.Visible = bHasComplementCotisation
            Me.DtPick_DtMiseEnFact.Visible = bHasDtMiseEnFact
            Me.Txt_NumOrdre.Visible = bHasDtMiseEnFact
            ' Date.MinValue is treated as "no limit date", so the picker stays hidden even for a
            ' billed invoice.
            Me.DtPick_DtLimitePaiement.Visible = bHasDtMiseEnFact And _Facture.DateLimitePaiement <> Date.MinValue
            Me.Txt_TotalPayeTTC.Visible = bHasDtMiseEnFact
            Me.Txt_ResteAPayerTTC.Visible = bHasDtMiseEnFact
            Me.Txt_LotPaiement.Visible = bHasLotPaiement
            Me.Txt_NumDemFacturation.Visible = bHasNumDemFact
            Me.DtPick_DtTitre.Visible = bHasTitre
            Me.Txt_NumTitre.Visible = bHasTitre
            Me.DtPick_DtPrel.Visible = bHasDtPrelèvement
            Me.txtDtDernRelance.Visible = bHasRelanceCompta
            Me.txtTypeRelance.Visible = bHasRelanceCompta
            Me.txtDtRejetPrel.Visible = bHasRejetPrélèvement

            Me.Txt_Observations.ReadOnly = bHasCommande

            ' With Not applied first and And before Or, this is (Not bHasPaiement) Or
            ' (bHasDtAnnulation And (bHasComplementCotisation Or bHasCommande)). A paid, cancelled
            ' invoice from a command shows the box, while a paid invoice that is not cancelled
            ' hides it.
            Me.Ck_Annule.Visible = Not bHasPaiement Or bHasDtAnnulation And (bHasComplementCotisation Or bHasCommande)
            ' Cancellation cannot be toggled by hand for invoices coming from a command or a
            ' cotisation complement.
            Me.Ck_Annule.Enabled = Not bHasComplementCotisation And Not bHasCommande

            Me.DtPick_DtAnnulation.Visible = bHasDtAnnulation
            Me.DtPick_DtAnnulation.ReadOnly = True

            Me.Txt_UserAnnulation.Visible = bHasDtAnnulation
            Me.Txt_UserAnnulation.ReadOnly = True

            Me.Txt_MotifAnnulation.Visible = bHasDtAnnulation
            Me.Txt_MotifAnnulation.ReadOnly = bHasComplementCotisation Or bHasCommande

            ' ========= FIN AFFICHAGE DES CONTROLES =========
        End If
    End Sub
    ''' <summary>
    ''' Reruns the whole MajAffiche so that every visibility based on _Facture.Annule is recomputed,
    ''' then moves the cursor to the reason field when the box is checked.
    ''' </summary>
    Private Sub Ck_Annule_CheckStateChanged(sender As Object, e As EventArgs) Handles Ck_Annule.CheckStateChanged
        MajAffiche()
        If Ck_Annule.Checked Then
            Txt_MotifAnnulation.Focus()
        End If
    End Sub

#End Region

#Region " Affichage - Panel Destinataire "

    Private Sub MajAffiche_Destinataire()
        If Not _Facture Is Nothing Then
            ' The holder control is shown only for third parties of type Cheptel.
            Me.ctlDetenteur.Visible = _Facture.NumeroTiers.TypeTiers = Lordaren.InterServices.Objets.TypeTiersEnum.Cheptel

            ' Address fields and the reload button share one rule: editable unless the invoice is
            ' read-only or comes from a cotisation complement.
            Dim bCanModif As Boolean = Not _Facture.IsReadOnly And Not _Facture.HasComplementCotisation
            Me.txtDestinataire1.TextEnabled = bCanModif
            Me.txtDestinataire2.TextEnabled = bCanModif
            Me.txtComplementAdresse.TextEnabled = bCanModif
            Me.txtAdressePrincipale.TextEnabled = bCanModif
            Me.txtDistributionSpeciale.TextEnabled = bCanModif
            Me.txtCodePostal.TextEnabled = bCanModif
            Me.txtCommune.TextEnabled = bCanModif
            Me.txtPays.TextEnabled = bCanModif

            Me.Btn_RechargerAdresse.Enabled = bCanModif
        End If
    End Sub

    ''' <summary>
    ''' Copies the third party's billing address into the invoice, then pushes the new values to the
    ''' bound controls with ResetCurrentItem. Nothing happens when Tiers is Nothing. A missing
    ''' billing address only produces a message with the formatted number and the type.
    ''' </summary>
    Private Sub Btn_RechargerAdresse_Click(sender As System.Object, e As System.EventArgs) Handles Btn_RechargerAdresse.Click
        If Not _Facture Is Nothing Then
            If _Facture.Tiers IsNot Nothing Then
                If _Facture.Tiers.AdresseFacturation Is Nothing Then
                    UserMessage.MessageCritical("TIERS NON TROUVE", "L'adresse de facturation du tiers '{0}' de type '{1}' n'a pas pû être chargée.", _
                                                    _Facture.Tiers.FormattedNumeroTiers, _Facture.NumeroTiers.TypeTiers)
                Else
                    _Facture.SetCompleteAdresse(_Facture.Tiers.AdresseFacturation)
                    dBindFacture.ResetCurrentItem()
                End If
            End If
        End If
    End Sub

#End Region

#Region " Affichage - Panel Articles "

    ''' <summary>
    ''' When the warning panel is shown, the article area shrinks by its height plus a 6-pixel
    ''' margin. For example, a 400-pixel panel with a 40-pixel warning gives 354, and without the
    ''' warning it gives 394.
    ''' </summary>
    Private Sub MajAffiche_Articles()
        If Not _Facture Is Nothing Then
            If _Facture.HasCommande Or _Facture.HasComplementCotisation Then
                Pan_ArticlesNonModifiables.Visible = True
                Me.SubPan_Articles.Height = Me.Pan_DetailArticles.Height - Pan_ArticlesNonModifiables.Height - 6
            Else
                Pan_ArticlesNonModifiables.Visible = False
                Me.SubPan_Articles.Height = Me.Pan_DetailArticles.Height - 6
            End If
        End If
    End Sub

    ''' <summary>
    ''' Cancels the failing grid operation. Because the event is handled, the grid's default error
    ''' dialog is not shown.
    ''' </summary>
    Private Sub dGrid_Articles_DataError(sender As Object, e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles dGrid_Articles.DataError
        e.Cancel = True
    End Sub

    Private Sub dBindArticles_ListChanged(sender As Object, e As System.ComponentModel.ListChangedEventArgs) Handles dBindArticles.ListChanged
        ' The title count follows every list change, including resets made by the binding source.
        Lbl_TitGridArticles.Text = "Liste des articles facturés (Nb: {0})".ToFormatInvariant(dBindArticles.Count)
    End Sub

#End Region

#Region " Affichage - Panel Suivi Paiement "


#End Region

#Region "Bouton Supprimer Edition"

    ''' <summary>
    ''' Deletes the current history edition and writes it at once. InvalidateRelatedEditions and
    ''' ResetBindings then make the list show the change. The edition buttons are refreshed whatever
    ''' the user answered.
    ''' </summary>
    Private Sub Btn_Supprimer_Click(sender As System.Object, e As System.EventArgs) Handles Btn_Supprimer.Click
        Dim Edt As Facturation.Editions.EditHistoViewFact
        Edt = dBindEditions.Current

        If Not Edt Is Nothing Then
            If UserMessage.MessageQuestion(MessageQuestionType.YesNo, "Demande de confirmation", "Etes-vous sûr de vouloir supprimer cette édition de l'historique ?") = UserMessageResponse.Yes Then
                Edt.Delete()
                Edt.SaveToDatabase()
                _Facture.InvalidateRelatedEditions()
                dBindEditions.ResetBindings(False)
            End If
            MajBoutons_Editions()
        End If
    End Sub


#End Region

#Region "Bouton Rééditer"

    Private Sub Btn_Reedition_Click(sender As System.Object, e As System.EventArgs) Handles Btn_Reedition.Click
        Dim EdtView As Facturation.Editions.EditHistoViewFact

        EdtView = dBindEditions.Current

        If Not EdtView Is Nothing Then
            ' The edition's model supplies a class type, which is instantiated for the edition's
            ' year and cast to IBasePublipostage. The Nothing test below handles a creation that
            ' returns nothing.
            _Publipostage = DirectCast(DirectCast(EdtView.Modele, GallaTor.Objets.Editions.BaseModeleEdition).ClassType.CreateInstance(EdtView.Annee), GallaTor.Objets.Editions.IBasePublipostage)

            If Not _Publipostage Is Nothing Then
                ' Form events are connected only for the length of the reprint, and the field is
                ' cleared afterwards so no publipostage instance stays attached to the form.
                ConnectBaseFormEvents(_Publipostage)
                _Publipostage.Reedition(EdtView)
                DisconnectBaseFormEvents(_Publipostage)
            Else
                UserMessage.MessageCritical("Erreur de chargement d'un publipostage", _
                                                "Le publipostage que vous voulez rééditer n'a pu être chargé.")
            End If
            _Publipostage = Nothing
        End If

    End Sub

#End Region

#End Region

End Class
End Namespace
