' Part of the contribution update form that refreshes the display from the loaded `_Cotisation`
' and `_Article`, and handles saving, reloading, address copying, invoice cancellation and the
' edition-history buttons. `MajAffiche` sets the buttons, the warning banner, the CVO panels and
' the species controls, and rebuilds the rubrique list. It then calls `MajButtons`, `MajPanels`
' and `MajAfficheOnglets` in that order, so the last two see the final button state and the
' selected rubrique. `Save` chains into `Reload`, which clears the bindings and calls `MajAffiche`
' again. Every edition-history action first goes through `CheckSaveState`, so pending changes are
' saved or the invoice is reloaded before the history is used.
Imports System.ComponentModel
Imports Lordaren.Belterex.Core
Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Editions
Imports GallaTor.Printing
Imports GallaTor.UI.Core
Imports Lordaren.Core.UI.Core
Imports Lordaren.Elevage.Core
Imports Lordaren.Facturation.Editions
Imports Lordaren.Facturation.Core.UI.Forms
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Objets.ModeleCotisation
Imports Lordaren.InterServices.Objets
Imports GMap.NET
Imports GallaTor.SqlServer
Imports GallaTor.UI

Imports ComponentFactory.Krypton.Toolkit
Imports Lordaren.Core.UI.Core.Saisie
Imports Lordaren.Core.UI.Forms
Imports GallaTor.Winforms.Krypton.Forms

Namespace Facturation.Winforms.Krypton.Forms.GestionCotisation
Partial Public NotInheritable Class MajCotisation
	Inherits Global.GallaTor.Winforms.Krypton.Forms.BaseForm
	Implements Global.Lordaren.Facturation.Winforms.Krypton.Forms.CompteTiers.IMajCotisationForm


#Region "Methods"

    ''' <summary>
    ''' Adds or removes one entry of `ListBox_Rubriques`, identified by the `ListItemType` kept in
    ''' its tag. An entry that already exists is never rebuilt. It is only removed when `bVisible`
    ''' is False. A missing entry is only created when `bVisible` is True.
    ''' </summary>
    Private Sub ProcessRubrique(
        ByVal codeModeDecompte As String,
        ByVal shortText As String,
        ByVal description As String,
        ByVal eType As ListItemType,
        ByVal bVisible As Boolean,
        ByVal bAvecTarif As Boolean,
        ByVal bDisableFacturer As Boolean,
        ByVal pan As PanelType,
        Optional ByVal estCVO As Boolean = False)

        Dim ii As ItemInfo

        ' The scan stops at the first entry of the same type, so each type appears at most once in
        ' the list.
        For Each it As KryptonListItem In ListBox_Rubriques.Items
            ii = DirectCast(it.Tag, ItemInfo)
            If ii.Type = eType Then
                If Not bVisible Then ListBox_Rubriques.Items.Remove(it)
                Exit Sub
            End If
        Next

        ' Reached only when no entry of this type exists. The new entry stores all its settings in
        ' an `ItemInfo` set as the item tag.
        If bVisible Then
            Dim it As New KryptonListItem()
            ii.CodeModeDecompte = codeModeDecompte
            ii.Type = eType
            ii.Description = description
            ii.AvecTarif = bAvecTarif
            ii.DisableFacturer = bDisableFacturer
            ii.TypePanel = pan
            ii.EstCVO = estCVO

            it.ShortText = shortText
            it.Tag = ii

            ' The enum value is used as the target position. For example, type value 3 goes in at
            ' index 3 when the list has 3 or more entries. With only 2 entries it is appended at
            ' index 2.
            If ListBox_Rubriques.Items.Count < CInt(eType) Then
                ListBox_Rubriques.Items.Add(it)
            Else
                ListBox_Rubriques.Items.Insert(CInt(eType), it)
            End If
        End If

    End Sub

#Region "MajAffiche"

	''' <summary>
	''' Does nothing when no contribution is loaded. The final enabled state of the save and cancel
	''' buttons comes from `MajButtons`, called near the end, which replaces the values set here
	''' with a test on `IsDirty` and the form's read-only flag.
	''' </summary>
	Private Sub MajAffiche()
        If (_Cotisation IsNot Nothing) Then
            ' Mise à jour des boutons
            Btn_Enregistrer.Enabled = _Cotisation.IsAllowedModification And (Not _Cotisation.IsReadOnly)
            Btn_Annuler.Enabled = _Cotisation.IsAllowedModification And (Not _Cotisation.IsReadOnly)

            ' Mise à jour de la bannière d'avertissement
            Pan_AvertModifInterdite.Visible = ((Not _Cotisation.IsAllowedModification) And (Not _Cotisation.IsReadOnly)) Or _Cotisation.CotisationValidee
            If Not _Cotisation.IsAllowedModification And (Not _Cotisation.IsReadOnly) Then
                Lbl_Avertissement.Text = "ATTENTION : Cette cotisation n'est pas modifiable car vous ne disposez pas de droits de type <{0}>.".ToFormatInvariant(_Cotisation.Organisme.LibelleCourt)
            ElseIf _Cotisation.CotisationValidee Then
                Lbl_Avertissement.Text = "ATTENTION : Cette cotisation est validée et n'est par conséquent plus modifiable."
            End If

            ' Mise à jour des boutons de spéciaux
            btnSpecForcerFacture.Visible = (Not _Cotisation.CotisationValidee) And _Cotisation.EstPrelevement And (Not _Cotisation.HasEditionAvisPrelevement)
            btnSpecPasserPrelevement.Visible = (Not _Cotisation.CotisationValidee) And _Cotisation.EstFacture
            btnSpecModeSpecial.Visible = MyBase.CurrentUser.IsVelbeTro

            'MAJ du panel de transfert de Dette ATM.
            If _Cotisation.HasCvoRetiree Then
                panTransfertDetteATM.Visible = True
                panScinderCVO.Visible = False
                lblTransfertDetteATM.Text = _Cotisation.LibelleInfoCvoRetiree
                lblTransfertDetteAtmMontant.Text = _Cotisation.LibelleInfoMontantCvoRetiree
            Else
                If _Cotisation.HasDetteCvoTransfereAtm Then
                    panTransfertDetteATM.Visible = True
                    panScinderCVO.Visible = False
                    lblTransfertDetteATM.Text = _Cotisation.LibelleInfoTransfertDetteAtm
                    lblTransfertDetteAtmMontant.Text = String.Empty
                Else
                    panTransfertDetteATM.Visible = False
                    panScinderCVO.Visible = _Cotisation.CanScinderCvo
                    lblTransfertDetteATM.Text = String.Empty
                    lblTransfertDetteAtmMontant.Text = String.Empty
                End If
            End If
            lblInfoMontantSansCVO.Text = _Cotisation.LibelleInfoMontantHorsCvo

            BanniereTitre = "Mise à jour de la cotisation n°{0}".ToFormatInvariant(_Cotisation.IdComplementCotisation)

            'Espèces et Catégorie cotisation BOVINS
            Select Case _Cotisation.CodeOrganisme
                Case "EDE67", "CRAEL"
                    ' `CodeAnnee` is compared as a string, which orders two-digit codes like
                    ' numbers. For example, "12" >= "05" is True and "04" >= "05" is False.
                    chkAdherentInternet.Visible = _Cotisation.CodeAnnee >= "05" And _Cotisation.TypeCotisation.CodeEspece = "BO"
                    cmbCategorie.Visible = _Cotisation.TypeCotisation.CodeEspece = "BO"
                    txtSectCL.Visible = _Cotisation.TypeCotisation.CodeEspece = "BO"
                Case "GDS67"
                    chkAdherentInternet.Visible = _Cotisation.CodeAnnee >= "09" And _Cotisation.TypeCotisation.CodeEspece = "BO"
                    cmbCategorie.Visible = False
                    txtSectCL.Visible = False
                Case Else
                    chkAdherentInternet.Visible = False
                    cmbCategorie.Visible = False
                    txtSectCL.Visible = False
            End Select

            'Fonctionnalité Internet
            cmbCategorie.ListeEnabled = Not _Cotisation.CotisationValidee
            cmbEspeceRegroupement.ListeEnabled = Not _Cotisation.CotisationValidee
            txtSectCL.TextEnabled = Not _Cotisation.CotisationValidee
			chkAdherentInternet.Enabled = Not _Cotisation.CotisationValidee

            ' Green when nothing remains to pay, even on a cancelled invoice, because that test
            ' comes first. Dark gray when the invoice is cancelled but a balance remains. Red
            ' otherwise.
            lblStatutPaiement.StateCommon.TextColor = If(_Cotisation.FactureRestePayer = 0, Color.Green, If(_Cotisation.FactureAnnule, Color.DarkGray, Color.Red))

            ' Mise à jour de la liste des rubriques de cotisation
            For Each Row As TypeCotisationArticle In _Cotisation.TypeCotisation.Articles
                MajRubrique(Row.ModeDecompte, True)
            Next
            ListBox_Rubriques.SelectedIndex = 0
            MajButtons()
            MajPanels()
            MajAfficheOnglets()
        End If
    End Sub

    Private Sub MajAfficheOnglets()
        ' A call made while a refresh is already running is dropped rather than nested. The flag
        ' is cleared once the tab steps end, even if one of them fails.
        If Not _MajAfficheOngletsRunning Then
            _MajAfficheOngletsRunning = True
            ' The steps run strictly in sequence. An exception in one step skips all later steps
            ' and propagates to the caller, after the `Finally` has released the flag.
            Try
                ' Mise à jour de l'article
                MajAffiche_Article()
                ' Mise à jour de l'adresse
                MajAffiche_AdresseTiers()
                ' Mise à jour de l'annulation
                MajAffiche_Annulation()
                ' Mise à jour des éditions et suivis
                MajAffiche_Editions()
                ' BOVINS - Mise à jour du livre et des mouvements
                MajAffiche_LivreBovins()
                ' BOVINS - Mise à jour des notifications Inter-Pro
                MajAffiche_StatNotifs()
                ' BOVINS - Mise à jour de la remise sur stock de N98
                MajAffiche_RemiseStockN98()
                ' BOVINS - Mise à jour de la CVO
                MajAffiche_CvoBovins()
                ' BOVINS - Mise à jour du forfait CVO pour tous services
                MajAffiche_CvoForfaitBovin()
                ' BOVINS - Mise à jour des remises
                MajAffiche_Remise()
                ' OVINS ET CAPRINS - Mise à jour du forfait E-levage
                MajAffiche_ForfaitELevageOC()
                ' OVINS - Mise à jour de la CVO
                MajAffiche_CvoOvins()
                ' CAPRINS - Mise à jour de la CVO
                MajAffiche_CvoCaprins()
                ' OVINS ET CAPRINS - Mise à jour du forfait CVO pour tous services
                MajAffiche_CvoForfaitOC()
                ' BOVINS/OVINS/CAPRINS - Mise à jour du forfait cvo 2015 pour tous services
                MajAffiche_CvoForfait_2015()
                ' BOVINS - Mise à jour du suivi APCA
                MajAffiche_SuiviAPCA()
                ' BOVINS/OVINS/CAPRINS - Mise à jour du forfait Notifications Electroniques 
                MajAffiche_ForfaitNotifElect()

                ' BOVINS - Mise à jour de la cotisation CPB   
                MajAffiche_CotisationCPB()
                ' BOVINS - Mise à jour des naissances CPB 
                MajAffiche_NaissancesCpb()

                ' OVINS ET CAPRINS - Mise à jour pour documentation circulaire
                MajAffiche_DocCircOC()
                'BOVINS - Mise à jour du forfait TOUT Elevage
                MajAffiche_ForfaitELevageBovin()

                ' VOLAILLES - Mise à jour du forfait E-levage
                MajAffiche_ForfaitElevageVolaille()
                ' VOLAILLES - Mise à jour du CVO
                MajAffiche_CvoVolailles()
                ' VOLAILLES - Mise à jour de la caisse de coup dur
                MajAffiche_CaisseCoupDurVolaille()

                ' OVINS ET CAPRINS - Mise à jour du recensement
                MajAffiche_RecensementOC()
                ' BOVINS - Mise à jour des renouvellements de boucles naisseurs
                MajAffiche_FacturationBouclesNaisBovin()
                ' BOVINS - Mise à jour des notifications papier C98 (réappro boucles)
                MajAffiche_FacturationBouclesN98()
                ' BOVINS - Mise à jour des notifications papier C10 (mutations)
                MajAffiche_FacturationBouclesN10()
                ' BOVINS - Mise à jour des notifications R2 
                MajAffiche_FacturationBouclesR2()
                MajAffiche_FacturationBouclesR2Conv()
                MajAffiche_FacturationBouclesR2Elec()

            Finally
                _MajAfficheOngletsRunning = False
            End Try
        End If
    End Sub

#End Region

#Region "Display"

    ''' <summary>
    ''' With no contribution, all three buttons are disabled. Otherwise, save and cancel need
    ''' unsaved changes and a form that is not in read-only mode, and viewing the invoice needs an
    ''' existing invoice.
    ''' </summary>
    Private Sub MajButtons()
        If _Cotisation Is Nothing Then
            Btn_Enregistrer.Enabled = False
            Btn_Annuler.Enabled = False
            btnVoirFacture.Enabled = False
        Else
            Btn_Enregistrer.Enabled = _Cotisation.IsDirty And (Not LectureSeule)
            Btn_Annuler.Enabled = _Cotisation.IsDirty And (Not LectureSeule)
            btnVoirFacture.Enabled = _Cotisation.Facture IsNot Nothing
        End If
    End Sub

    ''' <summary>
    ''' Fills both combo boxes. The category list is fixed, and its first entry has an empty value
    ''' shown as "-" to mean no category. The grouping species list comes from the reference
    ''' dictionary, keeping only rows whose `ValRef` is not empty.
    ''' </summary>
    Private Sub LoadCombos()
        ' Remplissage des catégories HCP, CPL, CPV, CPLV ou vide
        Dim itemcollCategorie As New GallaTor.UI.Specialized.StringComboItemCollection()
        itemcollCategorie.Add("", "-", "")
        itemcollCategorie.Add("HCP", "HCP", "HCP")
        itemcollCategorie.Add("CPL", "CPL", "CPL")
        itemcollCategorie.Add("CPV", "CPV", "CPV")
        itemcollCategorie.Add("CPLV", "CPLV", "CPLV")

		cmbCategorie.Initialize(itemcollCategorie)

		' Remplissage des espèces potentiels
		Dim cotisationEspeceRegroupementDictionary As DictionarySpecialized.CotisationEspeceRegroupementDictionary = DictionarySpecialized.CotisationEspeceRegroupementDictionary.NewInstance
		Dim itemCollERegr As New GallaTor.UI.Specialized.RefDiversComboItemCollection
		For Each Row As RefFacturationDivers In cotisationEspeceRegroupementDictionary.Values
			If Row.ValRef <> "" And Row.ValRef <> "" Then
				itemCollERegr.Add(Row)
			End If
		Next

		cmbEspeceRegroupement.Initialize(itemCollERegr)
	End Sub

    ''' <summary>
    ''' Rereads the contribution with property-change events switched off, so bound controls are not
    ''' notified field by field. It then reapplies the form's `_ModeSpecial` to the reloaded object
    ''' and refreshes the binding once. The binding reset and `MajAffiche` still run when no
    ''' contribution is loaded, and `MajAffiche` then does nothing.
    ''' </summary>
    Private Sub Reload()
        If _Cotisation IsNot Nothing Then
            _Cotisation.RaisePropertyChangeEvents = False
            _Cotisation.Reload()
            _Cotisation.ModeSpecial = _ModeSpecial
            _Cotisation.RaisePropertyChangeEvents = True
        End If

        ' Pushes the reloaded values to the bound controls in one pass, after events have been
        ' switched back on.
        dBindCotisation.ResetCurrentItem()

        MajAffiche()
    End Sub

    Private Sub Save()
        ' Kept because `Reload` runs `MajAffiche`, which moves the selection back to the first
        ' rubrique.
        Dim oRecupItem As Object = ListBox_Rubriques.SelectedItem

        If _Cotisation IsNot Nothing Then
            ' Sauvegarde en base de la cotisation
            If _Cotisation.SaveToDatabase() Then
                ' Only a successful database save triggers the reload and the update event, so
                ' listeners receive the freshly reloaded object. A failed save leaves the object
                ' and the display as they were.
                Reload()

                OnCotisationUpdated(New CotisationUpdatedEventArgs(_Cotisation, ActionRealiseSurObjet.Modification))
            End If

            ' Runs whether or not the save succeeded, putting the user back on the rubrique they
            ' were viewing.
            ListBox_Rubriques.SelectedItem = oRecupItem
        End If
    End Sub

    ''' <summary>
    ''' Asks the user only when there is something savable: unsaved changes, modification rights,
    ''' and neither the contribution nor the form read-only. In every other case, including no
    ''' contribution, it returns `None`, which callers treat like "Non" and reload the invoice.
    ''' </summary>
    Private Function CheckSaveState() As UserMessageResponse
        If _Cotisation Is Nothing Then
            Return UserMessageResponse.None
        ElseIf _Cotisation.IsDirty And _Cotisation.IsAllowedModification And (Not _Cotisation.IsReadOnly) And (Not LectureSeule) Then
            Return UserMessage.MessageQuestion(MessageQuestionType.OuiNonAnnuleOuAbandonner, "Valider les modifications ?", "Cette cotisation a été modififiée. Voulez-vous enregistrer ces modifications avant de poursuivre ?")
        Else
            Return UserMessageResponse.None
        End If
    End Function

#End Region

#Region "Onglets"

#Region "Mise à jour de l'affichage de l'onglet 'Article'"

    ''' <summary>
    ''' Without an article, the totals show an error marker and a zero VAT rate, and the optional
    ''' and discount labels are hidden. The discount text is left unchanged in that case because its
    ''' label is hidden.
    ''' </summary>
    Private Sub MajAffiche_Article()
        If (_Article Is Nothing) Then
            lblNombrePrix.Text = "! ERROR !"
            lblTotalHT.Text = "! ERROR !"
            lblTotalTva.Text = "! ERROR !"
            lblTotalTtc.Text = "! ERROR !"
            lblTauxTva.Text = "(0,00 %)"
            lblArticleFacultatif.Visible = False
            lblRemise.Visible = False
        Else
            lblNombrePrix.Text = _Article.LibelleNombreElementPrix
            lblTotalHT.Text = _Article.ReelHT.ToCurrencyString(2)
            lblTotalTva.Text = _Article.ReelTva.ToCurrencyString(2)
            lblTotalTtc.Text = _Article.ReelTtc.ToCurrencyString(2)
            lblTauxTva.Text = _Article.LibelleTauxTvaParenthese
            lblArticleFacultatif.Visible = _Article.Facultatif
            ' `P2` formats the rate as a percentage with two decimals. For example, `TauxRemise`
            ' 0.15 is shown as 15 percent with two decimals, and a rate of 0 hides the label.
            lblRemise.Text = "Une remise de {0:P2} est appliquée sur cette prestation.".ToFormatInvariant(_Article.TauxRemise)
            lblRemise.Visible = _Article.TauxRemise <> 0
        End If
        ' The tooltip carries the full text of the price-count label, including the error marker
        ' when no article is loaded.
        txtArticleToolTip.SetToolTip(lblNombrePrix, lblNombrePrix.Text)
        ' Refreshes the values of the article binding without reloading its property metadata.
        dBindArticle.ResetBindings(False)
    End Sub

#End Region

#Region "Mise à jour de l'affichage de l'onglet 'AdresseTiers'"

    ''' <summary>
    ''' Address fields and the two reload buttons are editable when the contribution is not
    ''' validated, or when special mode is active even on a validated one. The holder selector is
    ''' shown only for third parties of type Cheptel.
    ''' </summary>
    Private Sub MajAffiche_AdresseTiers()
        If _Cotisation IsNot Nothing Then
            Dim isEditingAllowed As Boolean = (Not _Cotisation.CotisationValidee) Or _ModeSpecial

            ' Détenteur
            ctlDetenteur.Visible = (_Cotisation.NumeroTiers.TypeTiers = TypeTiersEnum.Cheptel)
            ctlDetenteur.ListeEnabled = isEditingAllowed

            ' Adresse
            txtDestinataire1.TextEnabled = isEditingAllowed
            txtDestinataire2.TextEnabled = isEditingAllowed
            txtComplementAdresse.TextEnabled = isEditingAllowed
            txtAdressePrincipale.TextEnabled = isEditingAllowed
            txtDistributionSpeciale.TextEnabled = isEditingAllowed
            txtCodePostal.TextEnabled = isEditingAllowed
            txtCommune.TextEnabled = isEditingAllowed
            txtPays.TextEnabled = isEditingAllowed
            Btn_RechargerAdresseDet.Enabled = isEditingAllowed
            Btn_RechargerAdresseCour.Enabled = isEditingAllowed
        End If
    End Sub

    ''' <summary>
    ''' Copies the eight fields of the third party's billing address over the invoice address. If
    ''' that address is missing, an error is shown and the invoice address is left untouched.
    ''' </summary>
    Private Sub Btn_RechargerAdresseDet_Click(sender As Object, e As EventArgs) Handles Btn_RechargerAdresseDet.Click
        If (_Cotisation IsNot Nothing) AndAlso (_Cotisation.Tiers IsNot Nothing) Then
            If _Cotisation.Tiers.AdresseFacturation Is Nothing Then
                UserMessage.MessageCritical(
                    "TIERS NON TROUVE", "L'adresse de facturation du tiers '{0}' de type '{1}' n'a pas pû être chargée.".ToFormatInvariant(
                        _Cotisation.Tiers.FormattedNumeroTiers, _Cotisation.Tiers.NumeroTiers.TypeTiers))

                Exit Sub
            End If

            With _Cotisation.Tiers.AdresseFacturation
                _Cotisation.FactureDestinataire1 = .Destinataire1
                _Cotisation.FactureDestinataire2 = .Destinataire2
                _Cotisation.FactureComplementAdresse = .ComplementAdresse
                _Cotisation.FactureAdresseVoie = .AdresseVoie
                _Cotisation.FactureDistributionSpeciale = .DistributionSpeciale
                _Cotisation.FactureCodePostal = .CodePostal
                _Cotisation.FactureCommune = .Commune
                _Cotisation.FacturePays = .Pays
            End With

            ' The properties were set directly on the object, so the binding is reset to show the
            ' new values in the text boxes.
            dBindCotisation.ResetCurrentItem()
        End If
    End Sub

    ''' <summary>
    ''' Same copy as the billing-address button, but the source is the third party's mail address.
    ''' </summary>
    Private Sub Btn_RechargerAdresseCour_Click(sender As Object, e As EventArgs) Handles Btn_RechargerAdresseCour.Click
        If (_Cotisation IsNot Nothing) AndAlso (_Cotisation.Tiers IsNot Nothing) Then
            If _Cotisation.Tiers.AdresseCourrier Is Nothing Then
                UserMessage.MessageCritical(
                    "TIERS NON TROUVE", "L'adresse de courrier du tiers '{0}' de type '{1}' n'a pas pû être chargée.".ToFormatInvariant(
                        _Cotisation.Tiers.FormattedNumeroTiers, _Cotisation.Tiers.NumeroTiers.TypeTiers))

                Exit Sub
            End If

            With _Cotisation.Tiers.AdresseCourrier
                _Cotisation.FactureDestinataire1 = .Destinataire1
                _Cotisation.FactureDestinataire2 = .Destinataire2
                _Cotisation.FactureComplementAdresse = .ComplementAdresse
                _Cotisation.FactureAdresseVoie = .AdresseVoie
                _Cotisation.FactureDistributionSpeciale = .DistributionSpeciale
                _Cotisation.FactureCodePostal = .CodePostal
                _Cotisation.FactureCommune = .Commune
                _Cotisation.FacturePays = .Pays
            End With

            dBindCotisation.ResetCurrentItem()
        End If
    End Sub

    ''' <summary>
    ''' Stores the selected holder's number on the contribution, or clears it when nothing is
    ''' selected. `EndEdit` then commits the pending edit of the contribution binding.
    ''' </summary>
    Private Sub ctlDetenteur_DetenteurChanged(sender As Object, e As EventArgs) Handles ctlDetenteur.DetenteurChanged
        If _Cotisation IsNot Nothing Then
            _Cotisation.NumeroTiers = If(ctlDetenteur.SelectedTiers = Nothing, Nothing, ctlDetenteur.SelectedTiers.NumeroTiers)
            dBindCotisation.EndEdit()
        End If
    End Sub

#End Region

#Region "Mise à jour de l'affichage de l'onglet 'Annulation'"

    ''' <summary>
    ''' Applies only when an invoice exists. Cancellation stays editable while the invoice has no
    ''' payments without reductions, or has a payment incident. When the CVO debt was transferred,
    ''' the transfer slip must also have no sends. For example, an invoice with a plain payment and
    ''' no incident disables the checkbox.
    ''' </summary>
    Private Sub MajAffiche_Annulation()
        If _Cotisation IsNot Nothing AndAlso _Cotisation.Facture IsNot Nothing Then
            Dim bAllowToEdit As Boolean
            If _Cotisation.HasDetteCvoTransfereAtm Then
                bAllowToEdit = ((Not _Cotisation.Facture.HasPaiementsWithoutDiminutions) Or _Cotisation.Facture.HasIncidentPaiement) And
                               (Not _Cotisation.BordereauTransDetteAtm.HasEnvois)
            Else
                bAllowToEdit = (Not _Cotisation.Facture.HasPaiementsWithoutDiminutions) Or _Cotisation.Facture.HasIncidentPaiement
            End If

            Ck_Annule.Enabled = bAllowToEdit

            ' Date, user and reason are shown only on a cancelled invoice. The reason is editable
            ' exactly when the checkbox is.
            txtDtAnnulation.Visible = _Cotisation.FactureAnnule
            txtUserAnnulation.Visible = _Cotisation.FactureAnnule
            txtMotifAnnulation.Visible = _Cotisation.FactureAnnule
            txtMotifAnnulation.TextEnabled = Ck_Annule.Enabled

            picboxAnnulation.BackColor = panAnnulation.BackColor
        End If
    End Sub

    ''' <summary>
    ''' Writes the new state to the contribution and then redraws the tab, so the cancellation
    ''' fields appear or disappear at once. On checking, focus moves to the reason field so it can
    ''' be typed right away.
    ''' </summary>
    Private Sub Ck_Annule_CheckedChanged(sender As Object, e As EventArgs) Handles Ck_Annule.CheckedChanged
        _Cotisation.FactureAnnule = Ck_Annule.Checked

        MajAffiche_Annulation()
        If Ck_Annule.Checked Then txtMotifAnnulation.Focus()
    End Sub

#End Region

#Region "Mise à jour de l'affichage de l'onglet 'Edition'"

    ''' <summary>
    ''' All edition-history buttons share the same start. They need a contribution with an invoice,
    ''' and the save question can abort the action. "Oui" saves, and any other answer reloads the
    ''' invoice, so the history matches the database before it is used.
    ''' </summary>
    Private Sub btnSupprimerEdition_Click(sender As Object, e As EventArgs) Handles btnSupprimerEdition.Click
        If (_Cotisation Is Nothing) OrElse (_Cotisation.Facture Is Nothing) Then Exit Sub

        Dim rep As UserMessageResponse = CheckSaveState()

        If rep = UserMessageResponse.Annuler Then Exit Sub

        If rep = UserMessageResponse.Oui Then
            Save()
        Else
            _Cotisation.Facture.Reload()
        End If

        With _Cotisation.Facture
            Dim dr As EditHistoViewFact = DirectCast(dBindEditions.Current, EditHistoViewFact)

            If dr IsNot Nothing Then
                If UserMessage.MessageQuestion(
                    MessageQuestionType.OuiNon, "Demande de confirmation",
                    "Etes-vous sûr de vouloir supprimer cette édition de l'historique ?") = UserMessageResponse.Oui Then

                    ' The row is marked deleted and then written, so the deletion reaches the
                    ' database right away rather than waiting for a save of the contribution.
                    dr.Delete()
                    dr.SaveToDatabase()

                    ' Related editions are invalidated, then the invoice is regenerated, and both
                    ' binding sources are reset so the contribution fields and the history grid
                    ' show the new state.
                    .InvalidateRelatedEditions()

                    _Cotisation.RegenererFacture()

                    dBindCotisation.ResetBindings(False)
                    dBindEditions.ResetBindings(False)
                End If

                ' Runs whenever a history row was selected, whether the user confirmed the
                ' deletion or not.
                MajBoutons_Editions()
            End If
        End With
    End Sub

    Private Sub btnReeditionEdition_Click(sender As Object, e As EventArgs) Handles btnReeditionEdition.Click
        If (_Cotisation Is Nothing) OrElse (_Cotisation.Facture Is Nothing) Then Exit Sub

        Dim rep As UserMessageResponse = CheckSaveState()

        If rep = UserMessageResponse.Annuler Then Exit Sub

        If rep = UserMessageResponse.Oui Then
            Save()
        Else
            _Cotisation.Facture.Reload()
        End If

        Dim dr As EditHistoViewFact = DirectCast(dBindEditions.Current, EditHistoViewFact)
        If dr IsNot Nothing Then
            ' The publishing object is created from the class recorded on the edition's model,
            ' with the edition year as constructor argument. It is held in `_Publipostage` only
            ' for the duration of the reprint, and form events are connected around that call.
            _Publipostage = DirectCast(TypeExtensions.CreateInstance(dr.Modele.ClassType, dr.Annee), IBasePublipostage)

            If _Publipostage IsNot Nothing Then
                ConnectBaseFormEvents(_Publipostage)

                _Publipostage.Reedition(dr)

                DisconnectBaseFormEvents(_Publipostage)
            Else
                UserMessage.MessageCritical("Erreur de chargement d'un publipostage", "Le publipostage que vous voulez rééditer n'a pu être chargé.")
            End If
            _Publipostage = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Available only when the selected edition's model allows reminders. The created publishing
    ''' object is cast to `IEditionRelance` to queue the history entry, then the reminder is
    ''' printed. The history is refreshed afterwards even if loading the publishing object failed.
    ''' </summary>
    Private Sub btnEditionRelance_Click(sender As Object, e As EventArgs) Handles btnEditionRelance.Click
        If (_Cotisation Is Nothing) OrElse (_Cotisation.Facture Is Nothing) Then Exit Sub

        Dim rep As UserMessageResponse = CheckSaveState()

        If rep = UserMessageResponse.Annuler Then Exit Sub

        If rep = UserMessageResponse.Oui Then
            Save()
        Else
            _Cotisation.Facture.Reload()
        End If

        With _Cotisation.Facture
            Dim dr As EditHistoViewFact = DirectCast(dBindEditions.Current, EditHistoViewFact)

            If (dr IsNot Nothing) AndAlso dr.Modele.CanEditRelance Then
                _Publipostage = DirectCast(TypeExtensions.CreateInstance(dr.Modele.ClassType, dr.Annee), IBasePublipostage)

                If _Publipostage IsNot Nothing Then
                    ConnectBaseFormEvents(_Publipostage)

                    DirectCast(_Publipostage, IEditionRelance).AjouterElementRelance(dr.EditHisto)
                    _Publipostage.PrintRelance()

                    DisconnectBaseFormEvents(_Publipostage)
                Else
                    UserMessage.MessageCritical("Erreur de chargement d'un publipostage", "Le publipostage que vous voulez relancer n'a pu être chargé.")
                End If
                _Publipostage = Nothing

                .InvalidateRelatedEditions()

                _Cotisation.RegenererFacture()

                dBindCotisation.ResetBindings(False)
                dBindEditions.ResetBindings(False)

                MajBoutons_Editions()
            End If
        End With
    End Sub

    ''' <summary>
    ''' Prints a cheque anomaly letter for the invoice. If one was already printed, the user must
    ''' confirm, and the date of its last follow-up is shown in the question.
    ''' </summary>
    Private Sub btnPrintLettreAnomalieCheque_Click(sender As Object, e As EventArgs) Handles btnPrintLettreAnomalieCheque.Click
        If (_Cotisation Is Nothing) OrElse (_Cotisation.Facture Is Nothing) Then Exit Sub

        Dim userResp As UserMessageResponse = CheckSaveState()
        If userResp = UserMessageResponse.Annuler Then Exit Sub

        If userResp = UserMessageResponse.Oui Then
            Save()
        Else
            _Cotisation.Facture.Reload()
        End If

        Dim fact As Facture = _Cotisation.Facture
        If fact.EditionLettreAnomalie IsNot Nothing Then
            If UserMessage.MessageQuestion(MessageQuestionType.OuiNon,
                               "ATTENTION",
                               "Une lettre d'anomalie chèque a déjà été éditée le {0}. Etes-vous sûr de vouloir éditer une nouvelle lettre d'anomalie chèque ?",
                               _Cotisation.Facture.EditionLettreAnomalie.DernierSuivi.DateHeureEdition.ToShortDateString()
                               ) <> UserMessageResponse.Oui Then
                Exit Sub
            End If
        End If

        ' The letter goes through the contribution's cotisation slip model. If that model or its
        ' loaded publishing object is missing, nothing is printed and no message is shown.
        Dim bon As PublipostageBonCotisation = DirectCast(_Cotisation.ModeleBonCotisation, PublipostageBonCotisation)
        If bon IsNot Nothing Then
            bon.LoadPublipostageRenvoiCheque(fact)
            If bon.Publipostage IsNot Nothing Then
                ConnectBaseFormEvents(bon.Publipostage)
                ' The `Finally` disconnects the form events and resets the slip's publishing
                ' object even when adding or printing fails.
                Try
                    bon.AjouterElement(fact)
                    bon.Print()
                Finally
                    DisconnectBaseFormEvents(bon.Publipostage)
                    bon.ResetPublipostage()
                End Try

                ' After printing, related editions are invalidated and the invoice regenerated.
                ' The bindings are then reset so the new letter appears in the edition history.
                fact.InvalidateRelatedEditions()

                _Cotisation.RegenererFacture()

                dBindCotisation.ResetBindings(False)
                dBindEditions.ResetBindings(False)

                MajBoutons_Editions()
            End If
        End If
    End Sub

#End Region

#End Region

#End Region

End Class
End Namespace
