Imports GallaTor
Imports ComponentFactory.Krypton.Toolkit

Namespace Facturation.Winforms.Krypton.Forms.GestionCotisation
Partial Public NotInheritable Class MajCotisation
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm
    Implements Lordaren.Facturation.Winforms.Krypton.Forms.CompteTiers.IMajCotisationForm

#Region " Champs "

#End Region

#Region " Control Handlers "

    ''' <summary>
    ''' Gestion du chargement du formulaire
    ''' </summary>
    ''' <param name="sender">L'expediteur de l'évènement</param>
    ''' <param name="e">Les paramètres de l'évènement</param>
    ''' <remarks>
    ''' </remarks>
    Private Sub For_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Si c'est le runtime et non le design time.
        If Not DesignMode Then

            ' On cache temporairement l'objet <tabPanels>
            tabPanels.Visible = False

            ' Every control added to this container must be a KryptonPanel whose Tag holds a
            ' PanelType value. MajPanels casts each child to KryptonPanel and compares CInt(Tag)
            ' with the rubric's TypePanel, so any other control or tag type would make that loop
            ' throw.
            With HeadGrp_Main.Panel.Controls
                ' Je ne sais pas à quoi sert ce panel !!! (Seul lui est visible au départ...)
                .Add(panAdresse)
                panAdresse.Tag = PanelType.AdresseTiers
                panAdresse.Dock = DockStyle.Fill
                panAdresse.Visible = True

                ' Le panneau des annulations, protocole ou avoir
                .Add(panAnnulation)
                panAnnulation.Tag = PanelType.Annulation
                panAnnulation.Dock = DockStyle.Fill
                panAnnulation.Visible = True

                .Add(panEditions)
                panEditions.Tag = PanelType.Editions
                panEditions.Dock = DockStyle.Fill
                panEditions.Visible = True

                ' Le panneau de facturation des étiquettes liquidation/transfert plan bovin
                .Add(panLivreBovins)
                panLivreBovins.Tag = PanelType.LivreBovins
                panLivreBovins.Dock = DockStyle.Bottom
                panLivreBovins.Visible = False

                ' Le panneau de facturation des abattages et naissances bovins
                .Add(panStatNotif)
                panStatNotif.Tag = PanelType.StatNotifs
                panStatNotif.Dock = DockStyle.Bottom
                panStatNotif.Visible = False

                ' Le panneau de facturation des diminustions d'eff veau normand
                .Add(panRemise)
                panRemise.Tag = PanelType.Remise
                panRemise.Dock = DockStyle.Bottom
                panRemise.Visible = False

                ' Dans la même logique le panneau de facturation des remboursements d'étiquettes N98
                .Add(panRemboursementN98)
                panRemboursementN98.Tag = PanelType.RemboursementStockN98
                panRemboursementN98.Dock = DockStyle.Bottom
                panRemboursementN98.Visible = False

                ' Facturation de la cvo
                .Add(panCvoBovins)
                panCvoBovins.Tag = PanelType.CvoBovins
                panCvoBovins.Dock = DockStyle.Bottom
                panCvoBovins.Visible = False

                ' Facturation de la cotisation élevage ovin-caprin
                ' (elevage et volailles)
                .Add(panForfaitElevageOC)
                panForfaitElevageOC.Tag = PanelType.ForfaitElevageOC
                panForfaitElevageOC.Dock = DockStyle.Bottom
                panForfaitElevageOC.Visible = False

                ' Facturation de la cvo OC
                .Add(panCvoOvins)
                panCvoOvins.Tag = PanelType.CvoOvins
                panCvoOvins.Dock = DockStyle.Bottom
                panCvoOvins.Visible = False

                ' Facturation de la cvo caprins
                .Add(panCvoCaprins)
                panCvoCaprins.Tag = PanelType.CvoCaprins
                panCvoCaprins.Dock = DockStyle.Bottom
                panCvoCaprins.Visible = False

                .Add(panCvoForfaitOC)
                panCvoForfaitOC.Tag = PanelType.CvoForfaitOC
                panCvoForfaitOC.Dock = DockStyle.Bottom
                panCvoForfaitOC.Visible = False

                .Add(panCvoForfait_2015)
                panCvoForfait_2015.Tag = PanelType.CvoForfait_2015
                panCvoForfait_2015.Dock = DockStyle.Bottom
                panCvoForfait_2015.Visible = False

                ' Suivi de l'APCA
                .Add(panNbBovinsSuiviAPCA)
                panNbBovinsSuiviAPCA.Tag = PanelType.SuiviAPCA
                panNbBovinsSuiviAPCA.Dock = DockStyle.Bottom
                panNbBovinsSuiviAPCA.Visible = False

                ' Notifications électroniques
                .Add(panForfNotElec)
                panForfNotElec.Tag = PanelType.ForfaitNotifElectronique
                panForfNotElec.Dock = DockStyle.Bottom
                panForfNotElec.Visible = False

                ' Cotisation CPB.
                .Add(panCotisCPB)
                panCotisCPB.Tag = PanelType.CotisationCPB
                panCotisCPB.Dock = DockStyle.Bottom
                panCotisCPB.Visible = False

                ' Facturation des naissances CPB
                .Add(panFacturationVeauxCPB)
                panFacturationVeauxCPB.Tag = PanelType.NaissancesCPB
                panFacturationVeauxCPB.Dock = DockStyle.Bottom
                panFacturationVeauxCPB.Visible = False

                ' Documentation circulaire
                .Add(panDocCircOC)
                panDocCircOC.Tag = PanelType.DocCirOC
                panDocCircOC.Dock = DockStyle.Bottom
                panDocCircOC.Visible = False

                ' Forfaits d'elevage
                .Add(panForfaitElevageBovin)
                panForfaitElevageBovin.Tag = PanelType.ForfaitElevageBovins
                panForfaitElevageBovin.Dock = DockStyle.Bottom
                panForfaitElevageBovin.Visible = False

                .Add(panForfaitElevageVolaille)
                panForfaitElevageVolaille.Tag = PanelType.ForfaitElevageVolailles
                panForfaitElevageVolaille.Dock = DockStyle.Bottom
                panForfaitElevageVolaille.Visible = False

                ' Forfaits cvo volaille
                .Add(panCvoVolaille)
                panCvoVolaille.Tag = PanelType.CvoVolailles
                panCvoVolaille.Dock = DockStyle.Bottom
                panCvoVolaille.Visible = False

                .Add(panRecensementOC)
                panRecensementOC.Tag = PanelType.RecensementOC
                panRecensementOC.Dock = DockStyle.Bottom
                panRecensementOC.Visible = False

                ' Caisse de la Cotisation des Producteurs de Coups Durs des Volailles
                .Add(panCaisseCoupDurVolailles)
                panCaisseCoupDurVolailles.Tag = PanelType.CaisseCoupDurVolailles
                panCaisseCoupDurVolailles.Dock = DockStyle.Bottom
                panCaisseCoupDurVolailles.Visible = False

                ' Facturation des bouclages bovins
                .Add(panFacturationBouclesNaisBovin)
                panFacturationBouclesNaisBovin.Tag = PanelType.FactBouclesNaisBovin
                panFacturationBouclesNaisBovin.Dock = DockStyle.Bottom
                panFacturationBouclesNaisBovin.Visible = False

                .Add(panFacturationBouclesN98)
                panFacturationBouclesN98.Tag = PanelType.FactBouclesN98
                panFacturationBouclesN98.Dock = DockStyle.Bottom
                panFacturationBouclesN98.Visible = False

                .Add(panFacturationBouclesN10)
                panFacturationBouclesN10.Tag = PanelType.FactBouclesN10
                panFacturationBouclesN10.Dock = DockStyle.Bottom
                panFacturationBouclesN10.Visible = False

                .Add(panFacturationBouclesR2)
                panFacturationBouclesR2.Tag = PanelType.FactBouclesR2
                panFacturationBouclesR2.Dock = DockStyle.Bottom
                panFacturationBouclesR2.Visible = False

                .Add(panFacturationBouclesR2Conv)
                panFacturationBouclesR2Conv.Tag = PanelType.FactBouclesR2Conv
                panFacturationBouclesR2Conv.Dock = DockStyle.Bottom
                panFacturationBouclesR2Conv.Visible = False

                .Add(panFacturationBouclesR2Elec)
                panFacturationBouclesR2Elec.Tag = PanelType.FactBouclesR2Elec
                panFacturationBouclesR2Elec.Dock = DockStyle.Bottom
                panFacturationBouclesR2Elec.Visible = False
            End With
            ' The size is set once all panels are attached, before the first rubric is shown.
            Size = New Size(789, 535)
            ' Selectionne le premier items de la liste.
            If ListBox_Rubriques.Items.Count > 0 Then
                ListBox_Rubriques.SelectedIndex = 0
                MajPanels()
            End If
        End If

        ' Unlock the datastate.
        _Cotisation.UnlockDataStateValue(_CotisationDataStateLockKey)

        ' Clear the lock key.
        _CotisationDataStateLockKey = Guid.Empty

    End Sub

    Private Sub btnFermer_Click(sender As Object, e As EventArgs) Handles btnFermer.Click
        ' Any answer other than Yes, Cancel included, discards unsaved edits through Reload. The
        ' form then closes in every case.
        Select Case CheckSaveState()
            Case GallaTor.UI.Core.UserMessageResponse.Yes
                Save()
            Case Else
                Reload()
        End Select
        Me.Close()
    End Sub

    Private Sub btnVoirFacture_Click(sender As Object, e As EventArgs) Handles btnVoirFacture.Click

        ' No cotisation or facture?? Bail out.
        If _Cotisation Is Nothing OrElse _Cotisation.Facture Is Nothing Then Exit Sub

        'Vérifie s'il y a eu des changements.
        Select Case CheckSaveState()

            Case GallaTor.UI.Core.UserMessageResponse.Cancel
                ' L'utilisateur ne veut pas sauvegarder, on annule donc
                ' la demande d'ouverture de la facture.
                Exit Sub

            ' The save happens before the invoice form opens, so that form works on stored data.
            Case GallaTor.UI.Core.UserMessageResponse.Yes
                ' Des changements ont eu lieu et l'utilisateur veut les
                ' sauvegarder, on le fait donc avant d'ouvrirla facture.
                Save()

            ' Only the invoice is reloaded here, not the cotisation, so unsaved edits on the
            ' cotisation stay in memory while the invoice is shown.
            Case Else
                ' Ici pas de changement detecté ou l'utilise ne veut pa sauvegarder.
                ' Pour être certain, on force un reload de la facture. Cela permet
                ' de prendre en compte l'appel non sauvegardés âr la fermeture.
                _Cotisation.Facture.Reload()

        End Select

        ' Affiche la facture.
        Using mf As New MajFacture(_Cotisation.Facture, _FactureUIWorker)
            ' The invoice form inherits this form's read-only state, so it cannot be used to edit
            ' what this form forbids.
            mf.LectureSeule = LectureSeule
            mf.ShowDialog(GallaTor.Winforms.Core.InitialFormPosition.CenterScreen, Me)
        End Using

        ' The facture (along with the cotisation) was probably modified, so reload.
        Reload()

    End Sub

    Private Sub Btn_Annuler_Click(sender As Object, e As EventArgs) Handles Btn_Annuler.Click
        CursorSetHourglass()
        Reload()
        ' Listeners are told the cotisation was reloaded, so they drop their view of the discarded
        ' edits.
        OnCotisationUpdated(New Facturation.Objets.CotisationUpdatedEventArgs(_Cotisation, GallaTor.Objets.Core.ActionRealiseSurObjet.Abandon))
        CursorSetDefaut()
    End Sub

    Private Sub Btn_Enregistrer_Click(sender As Object, e As EventArgs) Handles Btn_Enregistrer.Click
        CursorSetHourglass()
        ' The cursor shows busy only for the duration of the save.
        Save()
        CursorSetDefaut()
    End Sub

    ''' <summary>
    ''' Gestion de l'évènement click sur le boutont [btnTransfertATM]
    ''' </summary>
    ''' <param name="sender">L'expediteur de l'évènement</param>
    ''' <param name="e">Les paramètres de l'évènement</param>
    ''' <remarks>
    ''' </remarks>
    Private Sub btnTransfertATM_Click(sender As Object, e As EventArgs) Handles btnTransfertATM.Click

        ' Confirmation de la mission.
        If GallaTor.UI.Core.UserMessage.MessageQuestion(GallaTor.UI.Core.MessageQuestionType.YesNo,
                                          "Opération non réversible !",
                                          "Le transfert que vous allez effectuer est irréversible. " &
                                          "Etes-vous sûr de vouloir continuer ?") <> GallaTor.UI.Core.UserMessageResponse.Yes Then Exit Sub

        ' Transfert effectué...
        If _Cotisation.CanScinderCvo = False Then
            ' The refusal reason from MotifRefusScinderCvo fills the {0} placeholder.
            GallaTor.UI.Core.UserMessage.MessageCritical("Opération non effectuée", "Le statut de cette cotisation ne permet pas le transfert de la C.V.O." & Environment.NewLine & Environment.NewLine & "Motif :" & Environment.NewLine & Environment.NewLine & "{0}", _Cotisation.MotifRefusScinderCvo)
        ElseIf _Cotisation.ScinderCvo() Then
            GallaTor.UI.Core.UserMessage.MessageInformation("Transfert effectué", "Le transfert de la C.V.O s'est déroulé correctement.")
        Else
            GallaTor.UI.Core.UserMessage.MessageCritical("Opération non effectuée", "Le transfert de la C.V.O n'a pas été effectué correctement.")
        End If

        ' The update event is raised and the form closes whatever the outcome: refused, succeeded
        ' or failed.
        OnCotisationUpdated(New Facturation.Objets.CotisationUpdatedEventArgs(_Cotisation,
                                                                              GallaTor.Objets.Core.ActionRealiseSurObjet.Modification))

        ' Ferme la fenetre TAF.
        Me.Close()

    End Sub

    ''' <summary>
    ''' Mode facture de la cotisation actuel
    ''' </summary>
    ''' <param name="sender">L'expediteur de l'évènement</param>
    ''' <param name="e">Les paramètres de l'évènement</param>
    ''' <remarks>
    ''' </remarks>
    Private Sub cmdModeFacture_Execute(sender As Object, e As EventArgs) Handles cmdModeFacture.Execute
        If _Cotisation Is Nothing Then Exit Sub
        ' The billing type is set before the totals are recalculated, so the saved totals match
        ' the new type.
        _Cotisation.TypeFacture = "F"
        _Cotisation.RecalculTotaux()
        ' Total recalculé
        Save()
        ' Sauvegarde les modifications
        Reload()
    End Sub
    ''' <summary>
    ''' Mode facture de la cotisation par prelevement
    ''' </summary>
    ''' <param name="sender">L'expediteur de l'évènement</param>
    ''' <param name="e">Les paramètres de l'évènement</param>
    ''' <remarks>
    ''' </remarks>
    Private Sub cmdModePrelevement_Execute(sender As Object, e As EventArgs) Handles cmdModePrelevement.Execute
        If _Cotisation Is Nothing Then Exit Sub

        ' Tente de determiner un mode prelev/auto directemlement depuis la cotisation
        _Cotisation.DeterminerPrelevementAuto(False)
        ' The totals are recalculated after the direct-debit attempt and before the save, so the
        ' stored amounts follow whichever mode was kept.
        _Cotisation.RecalculTotaux()
        ' Total recalculé
        ' Sauvegarde les modifications
        Save()
        Reload()

        ' Cherche si le type de prestation associé à la cotisation 
        ' existe dans les prélèvements en cours
        If _Cotisation.EstFacture Then
            GallaTor.UI.Core.UserMessage.MessageWarning("Pas d'autorisation de prélèvement active !",
                                               "Le changement en mode <prélèvement> de cette cotisation n'a pas " &
                                               "pu se faire car aucune autorisation de prélèvement active au {0} " &
                                               "n'a été trouvée pour ce type de prestation.",
                                               _Cotisation.DateValeur.ToShortDateString)
        End If

    End Sub
    ''' <summary>
    ''' Mode "facture spéciale" de la cotisation.
    ''' </summary>
    ''' <param name="sender">L'expediteur de l'évènement</param>
    ''' <param name="e">Les paramètres de l'évènement</param>
    ''' <remarks>
    ''' </remarks>
    Private Sub cmdModeSpecial_Execute(sender As Object, e As EventArgs) Handles cmdModeSpecial.Execute
        ' The field and the cotisation are kept in step. Nothing is saved here, only the display
        ' is refreshed.
        _ModeSpecial = Not _ModeSpecial
        _Cotisation.ModeSpecial = _ModeSpecial
        MajAffiche()
    End Sub

    Private Sub ListBox_Rubriques_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox_Rubriques.SelectedIndexChanged
        MajPanels()
    End Sub

    ''' <summary>
    ''' This method has no Handles clause, so it runs only once attached to the cotisation's
    ''' DataStateChanged event.
    ''' </summary>
    Private Sub _Cotisation_DataStateChanged(sender As Object, e As GallaTor.Objets.Core.DataStateChangedEventArgs)
        MajButtons()
    End Sub

    ''' <summary>
    ''' This method has no Handles clause, so it runs only once attached to the cotisation's
    ''' PropertyChanged event.
    ''' </summary>
    Private Sub _Cotisation_PropertyChanged(sender As Object, e As ComponentModel.PropertyChangedEventArgs)
        ' The prefix match ignores case, so any property whose name begins with "Articles"
        ' refreshes the article display.
        If e.PropertyName.StartsWith("Articles", StringComparison.OrdinalIgnoreCase) Then
            MajAffiche_Article()
        End If
    End Sub

    Private Sub cmbCategorie_ValueChanged(sender As Object, e As EventArgs) Handles cmbCategorie.ValueChanged
        ' Si le control est affiché...
        If cmbCategorie.Visible = True Then

            Dim CodeCategorie As String = cmbCategorie.SelectedModel
            If Not String.IsNullOrEmpty(CodeCategorie) AndAlso CodeCategorie.Substring(0, 3) = "CPL" Then
                txtSectCL.Visible = True
            Else
                ' The text is cleared when the box is hidden, so a hidden sector value is not kept
                ' on the record.
                txtSectCL.Visible = False : txtSectCL.Text = String.Empty
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mets à jours les panneaux du navigateur.
    ''' </summary>
    Private Sub MajPanels()

        ' Every list item must be a KryptonListItem whose Tag is an ItemInfo. Otherwise DirectCast
        ' here or CType below throws.
        Dim Item As KryptonListItem = DirectCast(ListBox_Rubriques.SelectedItem, KryptonListItem)
        If Item Is Nothing Then
            ' Rend invisible tous les panneaux.
            For Each panel As KryptonPanel In HeadGrp_Main.Panel.Controls
                If panel.Visible = True Then panel.Visible = False
            Next

            With HeadGrp_Main
                .ValuesPrimary.Heading = String.Empty
                .ValuesPrimary.Image = Nothing
                .ValuesSecondary.Heading = String.Empty
            End With
            Exit Sub
        End If

        ' Determine le type de Panel a afficher
        Dim info As ItemInfo = CType(Item.Tag, ItemInfo)

        For Each panel As KryptonPanel In HeadGrp_Main.Panel.Controls

            ' Le panneau "facturation" a l'objet d'un traitement separé.
            If panel Is panFacturer Then Continue For

            ' Only the panel whose tag matches the rubric is shown. The Fill panels start visible
            ' in For_Load, and this loop hides all but the matching one.
            If CInt(panel.Tag) = info.TypePanel Then
                ' Affiche le panel
                If panel.Visible = False Then panel.Visible = True

            Else
                ' Masque tous les autres panels
                If panel.Visible = True Then panel.Visible = False
            End If
        Next

        ' Traitement special du panneau facturation
        panFacturer.Visible = info.AvecTarif

        ' Only rubrics with a tariff and a non-empty counting-mode code get an article. Either
        ' condition missing leads to the unbound branch.
        If info.AvecTarif And Not String.IsNullOrEmpty(info.CodeModeDecompte) Then
            ' Récupère l'article courant lié à la cotisation et la rubrique associée.
            _Article = _Cotisation.ArticlesTous(info.CodeModeDecompte)
            ' puis met à jour la source de données pour la liaison aux controles.
            Me.dBindArticle.DataSource = _Article
        Else
            ' Aucun article associé à la rubrique -> Crée un article vide
            ' pour empêcher l'operation de la liaison avec le control.
            Me.dBindArticle.DataSource = GetType(Facturation.Objets.CotisationArticle)
            ' MajAffiche_Article, called next, must accept a Nothing article.
            _Article = Nothing
        End If

        ' Affiche le total.
        MajAffiche_Article()

        ' The tabs are refreshed after the article binding is set.
        MajAfficheOnglets()

        ' Affiche les informations supplementaires de la rubrique 
        chkAFacturer.Enabled = (info.EstCVO = False Or _Cotisation.HasDetteCvoTransfereAtm = False) AndAlso
                               (info.DisableFacturer = False And _Cotisation.CotisationValidee = False)

        With HeadGrp_Main
            .ValuesPrimary.Heading = Item.ShortText
            .ValuesSecondary.Heading = info.Description
        End With

    End Sub

#End Region

End Class
End Namespace
