Imports GallaTor.Objets.Core
Imports GallaTor.Winforms.Krypton.Forms
Imports GallaTor.Winforms.Krypton.Controls
Imports GallaTor.Winforms.Core
Imports GallaTor.UI.Specialized
Imports GallaTor.Objets.Editions

Imports Lordaren.Elevage.Objets.ManifElevage
Imports Lordaren.Elevage.Params.Core
Imports Lordaren.Elevage.Params.ManifElevage
Imports Lordaren.Elevage.Editions.Publipostages
Imports System.IO
Imports ComponentFactory.Krypton.Toolkit
Imports Lordaren.Elevage.Objets.Core
Imports GallaTor.UI.Core
Imports GallaTor.Extensions
Imports System.ComponentModel


Partial Public NotInheritable Class GestBovinInscritManif
    Inherits BaseForm

#Region " Event click bouton AJOUTER BOVIN "

    ''' <summary>
    ''' The identifiers already in the list are gathered as formatted strings, so two animals count
    ''' as the same only when their formatted identifiers match. When no list is loaded the set
    ''' stays empty and no animal is treated as a duplicate.
    ''' </summary>
    Private Sub Btn_AddBovin_Click(sender As System.Object, e As System.EventArgs) Handles btnAddBovin.Click

        ' Le bovin en cours de saisie
        If ctlBovin_LoadBovin.Bovin Is Nothing Then Exit Sub

        ' On se met en mode attente
        CursorSetHourglass()
        Dim lstIdBovin As New HashSet(Of String)
        If _ColBovin IsNot Nothing Then
            For Each bovpres As BovinPresente In _ColBovin
                lstIdBovin.Add(bovpres.NumeroBovin.IdentifiantBovinFormatted)
            Next
        End If
        ' Without a selected event nothing is extracted and only the panel display is refreshed.
        Dim evh As Evenement = TryCast(dBindEvenement.Current, Evenement)

        If evh IsNot Nothing Then
            If lstIdBovin.Contains(ctlBovin_LoadBovin.Bovin.IdentifiantBovinFormatted) Then
                UserMessage.MessageCritical("Bovin déjà présent dans la liste !", "Le bovin {0} est déjà présent dans la liste. Il ne peut être ajouté une seconde fois.", ctlBovin_LoadBovin.Bovin.IdentifiantBovinFormatted)
            Else
                ' On charge l'entité avec les données saisies par l'utilisateur
                Dim bovpres As BovinPresente = BovinPresenteExtractor.ExtraireBovin(evh, ctlBovin_LoadBovin.Bovin)
                ' If extraction returns Nothing, the panel keeps its previous source and mode, and
                ' the display is still refreshed.
                If bovpres IsNot Nothing Then

                    ' On met à jour le mode
                    _Mode = ModeMajObjet.Ajout

                    ' On affecte la DataSource
                    dBindBovin.DataSource = bovpres
                    ' False means the bound properties have not changed; only the values are
                    ' re-read from the new object.
                    dBindBovin.ResetBindings(False)
                End If
                MajAfficheBovin()
            End If
        Else
            MajAfficheBovin()
        End If

        ' The input control is cleared on every path, including a rejected duplicate and the case
        ' where no event is selected.
        ctlBovin_LoadBovin.ResetBovin()

        ' On rétablir la flêche
        CursorSetDefaut()
        Btn_AjouterBovin.Focus()

    End Sub

#End Region

#Region " Event click bouton MAJ BOVIN identité"

    Private Sub btnMajIdentite_Click(sender As Object, e As System.EventArgs) Handles btnMajIdentite.Click

        Dim bovpres As BovinPresente = dBindBovin.Current
        If bovpres IsNot Nothing Then
            CursorSetHourglass()
            ' Alerts are re-evaluated and milk records cleaned only after the new data is loaded,
            ' so both reflect it. The same order is used for the category and milk refreshes.
            BovinPresenteExtractor.ChargeIdentite(bovpres)

            bovpres.EvaluateAlertes()
            bovpres.NettoyerPerfLaitieres()
            MajAfficheBovin()
            CursorSetDefaut()
        End If

    End Sub

#End Region

#Region " Event click bouton MAJ BOVIN catégorie"

    Private Sub btnActualiserCategorie_Click(sender As Object, e As System.EventArgs) Handles btnActualiserCategorie.Click

        Dim bovpres As BovinPresente = dBindBovin.Current
        If bovpres IsNot Nothing Then
            CursorSetHourglass()

            BovinPresenteExtractor.DetermineCategorie(bovpres)

            bovpres.EvaluateAlertes()
            bovpres.NettoyerPerfLaitieres()
            MajAfficheBovin()
            CursorSetDefaut()
        End If
    End Sub

#End Region

#Region " Event click bouton EFFACER BOVIN"

    Private Sub Btn_EffacerBovin_Click(sender As System.Object, e As System.EventArgs) Handles Btn_EffacerBovin.Click
        ResetMajBovin()
    End Sub

#End Region

#Region " Event click bouton AJOUTER BOVIN"

    Private Sub Btn_AjouterBovin_Click(sender As System.Object, e As System.EventArgs) Handles Btn_AjouterBovin.Click

        Dim bovpres As BovinPresente = TryCast(dBindBovin.Current, BovinPresente)

        ' Validation de la saisie
        If bovpres IsNot Nothing AndAlso bovpres.Validate Then

            ' On enregistre le bovin.
            If bovpres.SaveToDatabase Then

                ' On recharge l'entité
                bovpres.Reload()

                ' Le nouveau bovin est ajouté à la collection. 
                _ColBovin.Add(bovpres)
            End If

            ' On réinitialise la zone de saisie au mode ajout
            ResetMajBovin()
        End If

    End Sub

#End Region

#Region " Event click bouton MODIFIER BOVIN"

    ''' <summary>
    ''' The panel holds a copy of the list item, so the list is unchanged until the edited copy
    ''' replaces it at the index found through its ObjectId. If the ObjectId is not in the list,
    ''' nothing is saved and the panel stays open.
    ''' </summary>
    Private Sub Btn_ModifierBovin_Click(sender As System.Object, e As System.EventArgs) Handles Btn_ModifierBovin.Click

        Dim bovpres As BovinPresente = TryCast(dBindBovin.Current, BovinPresente)

        ' Validation de la saisie
        If bovpres IsNot Nothing AndAlso bovpres.Validate Then

            ' Le bovin en cours de mise à jour
            Dim idx As Integer = _ColBovin.FindObjectIndexByGuid(bovpres.ObjectId)

            ' On remplace le bovin dans la collection s'il est trouvé
            If idx <> -1 Then

                ' On enregistre les informations
                If bovpres.SaveToDatabase Then
                    bovpres.Reload()

                    ' On met à jour le bovin dans la collection
                    _ColBovin(idx) = bovpres

                    ' On remet en mode d'ajout
                    ResetMajBovin()
                End If
            End If

        End If

    End Sub

#End Region

#Region " Event click bouton SUPPRIMER BOVIN"

    Private Sub Btn_SupprimerBovin_Click(sender As System.Object, e As System.EventArgs) Handles Btn_SupprimerBovin.Click

        ' Récupération du bovin
        Dim bovpres As BovinPresente = TryCast(dBindBovin.Current, BovinPresente)

        If bovpres IsNot Nothing Then

            ' Récupération de l'index du bovin dans la collection
            Dim idx As Integer = _ColBovin.FindObjectIndexByGuid(bovpres.ObjectId)

            ' Si trouvé, on supprime le bovin de la collection
            If idx <> -1 Then
                ' Delete only marks the entity. It is removed from the list only when that mark is
                ' set and the database save succeeds. If the save fails, it stays in the list and
                ' the panel is still reset.
                bovpres.Delete()

                If bovpres.DataState = DataState.Deleted Then

                    ' On enregistre l'entité.
                    If bovpres.SaveToDatabase Then
                        _ColBovin.RemoveAt(idx)
                    End If

                    ' Le bovin est effacé, la saisie est réinitialisée.
                    ResetMajBovin()
                End If
            End If

        End If

    End Sub

#End Region

#Region " Evnt click bouton créer panneau "

    Private Sub Btn_PrintPanneauBovin_Click(sender As System.Object, e As System.EventArgs) Handles Btn_PrintPanneauBovin.Click

        ' Impression du panneau
        PrintPanneauBovin(PanneauMode.Impression)

    End Sub

#End Region

#Region " Event click bouton ENREGISTRER Panneau bovin "

    Private Sub Btn_SavePanneauBovin_Click(sender As Object, e As System.EventArgs) Handles Btn_SavePanneauBovin.Click
        PrintPanneauBovin(PanneauMode.Enregistrement)
    End Sub

#End Region

#Region " Sub PrintPanneauBovin "

    ''' <summary>
    ''' Procédure permettant de créer le panneau d'un bovin.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PrintPanneauBovin(mode As PanneauMode)

        ' Récupération du bovin en cours
        Dim bovPres As BovinPresente = TryCast(dBindBovin.Current, BovinPresente)

        ' Both modes need a template, and saving also needs a folder. Each mode exits early when a
        ' needed choice is missing.
        If bovPres IsNot Nothing Then

            ' Sélection du modèle de panneau.
            Dim chooseArg As New ChoosePrinterEventArgs
            Dim model As Type = Nothing
            Dim folder As String = Nothing
            ' The answer, template and folder are read inside the Using block, while the dialog
            ' still exists. Exiting on cancel still disposes the dialog.
            Using dial As New ChoosePanneauDialog(mode)

                ' Affichage de la boîte de saisie.
                dial.ShowDialog(InitialFormPosition.CenterParent)

                ' Objet de réponse de la boîte de dialogue.
                chooseArg.SetReponse(dial)

                ' Si l'utilisateur à annuler la sélection d'un réseau, on sort.
                If chooseArg.CancelPrint Then Exit Sub

                ' Si l'utilisateur a choisi un model d'enregistrement
                model = dial.ModelSelected
                folder = dial.FolderSelected
            End Using

            If mode = PanneauMode.Impression Then
                If model Is Nothing Then Exit Sub
            ElseIf mode = PanneauMode.Enregistrement Then
                If model Is Nothing OrElse String.IsNullOrEmpty(folder) Then Exit Sub
            End If

            ' Création de la boîte de génération des panneaux.
            Using panneau As PanneauBovinBasePublipostage = model.CreateInstance

                ' Ajout du bovin
                bovPres.Selected = True
                ' The panel document only counts selected elements, so the animal is marked as
                ' selected first. The flag stays set afterwards.
                panneau.AjouterElement(bovPres)

                ' S'il n'y a pas de sélection, on ne fait rien et on sort
                If panneau.NombreTotalSelectionne = 0 Then Exit Sub

                ' Connexion des évènements de la boîte
                ConnectBaseFormEvents(panneau)

                If mode = PanneauMode.Impression Then

                    ' Lancement de l'édition
                    panneau.Print(False, False, chooseArg)

                ElseIf mode = PanneauMode.Enregistrement Then

                    ' Event handlers are connected only after the selection count check, so the
                    ' early exit above has nothing to disconnect.
                    panneau.SaveAsWordFile(New DirectoryInfo(folder))

                End If

                ' Déconnexion des évènements de la boîte
                DisconnectBaseFormEvents(panneau)

            End Using

        End If

    End Sub

#End Region

#Region " Evènement lever alerte "

    ''' <summary>
    ''' For an animal not yet saved (DataState.New), the raised alert is kept in memory and stored
    ''' when the animal itself is saved. Otherwise the alert is saved at once.
    ''' </summary>
    Private Sub btnLeverAlerte_Click(sender As System.Object, e As System.EventArgs) Handles btnLeverAlerte.Click
        ' Le bovin en cours
        Dim bovin As BovinPresente = TryCast(dBindBovin.Current, BovinPresente)
        If bovin IsNot Nothing Then

            ' L'alerte sélectionnée
            Dim alerte As AlerteBovinPresente = dBindAlertes.Current

            ' S'il y a une alerte sélectionnée et qu'elle n'est pas levée
            If alerte IsNot Nothing AndAlso Not alerte.EstLevee Then

                ' On lève l'alerte
                alerte.LeverAlerte()

                ' S'il y a un bovin en cours de gestion, cela signifie qu'il est présent
                ' dans la liste des bovins de l'exploitation. Il faut donc agir directement
                ' sur la collection de la bdd.
                If bovin.DataState <> DataState.New Then
                    ' The grid is refreshed so it shows the alert's new state.
                    alerte.SaveToDatabase()
                    dBindAlertes.ResetBindings(False)

                End If

                ' On met à jour les information
                MajAfficheAlertes()

            End If

        End If
    End Sub

#End Region

#Region " Evnènement réactiver alerte "

    ''' <summary>
    ''' This mirrors the raise handler: the alert is saved at once only when the animal already
    ''' exists in the database.
    ''' </summary>
    Private Sub btnReactiverAlerte_Click(sender As System.Object, e As System.EventArgs) Handles btnReactiverAlerte.Click

        ' Le bovin en cours
        Dim bovin As BovinPresente = TryCast(dBindBovin.Current, BovinPresente)
        If bovin IsNot Nothing Then

            ' L'alerte sélectionnée
            Dim alerte As AlerteBovinPresente = dBindAlertes.Current

            ' S'il y a une alerte sélectionnée et elle a été levée
            If alerte IsNot Nothing AndAlso alerte.EstLevee Then

                ' On réactive l'alerte
                alerte.ReactiverAlerte()

                ' S'il y a un bovin en cours de gestion, cela signifie qu'il est présent
                ' dans la liste des bovins de l'exploitation. Il faut donc agir directement
                ' sur la collection de la bdd.
                If bovin.DataState <> DataState.New Then
                    alerte.SaveToDatabase()
                    dBindAlertes.ResetBindings(False)
                End If

                ' On met à jour les informations
                MajAfficheAlertes()
            End If
        End If
    End Sub

#End Region

#Region " Evnènement Ouvrir le détail de l'alerte "

    Private Sub btnDetailAlerte_Click(sender As System.Object, e As System.EventArgs) Handles btnDetailAlerte.Click
        OuvrirDetailAlerte()
    End Sub

#End Region

#Region " Methode pour mettre à jour tous les bovins sélectionnés "

    ''' <summary>
    ''' The panel is reset first, so pending edits are offered for saving before the batch changes
    ''' the same animals.
    ''' </summary>
    Private Sub btnActualiserListe_Click(sender As Object, e As System.EventArgs) Handles btnActualiserListe.Click

        ' On réinitialise la zone de saisie du bouvillon
        ResetMajBovin()

        ' Barre de progression
        StatusSetInfo(FormIcons.Processing, "Démarrage de l'actualisation des bovins ...")
        ' The bar length comes from SelectedItems.Count. The total shown in the summary comes from
        ' NombreTotalSelectionne.
        ProgressBarInitialize(_ColBovin.SelectedItems.Count)

        ' On active le curseur 'sablier'
        CursorSetHourglass()

        Dim idxProgress As Integer = 1
        Dim nbUpdate As Integer = 0
        ' Animals left unchanged are total minus saved minus failed. For example, 10 selected, 6
        ' saved and 1 failed gives 3 unchanged.
        Dim nbTotal As Integer = _ColBovin.NombreTotalSelectionne
        Dim nbErreurs As Integer = 0

        ' On parcours la liste des animaux sélectionnés.
        For Each bovpres As BovinPresente In _ColBovin.SelectedItems

            ' Barre de progression
            ProgressBarSetValue(idxProgress)
            StatusSetInfo(FormIcons.Processing, "Actualisation du bovin {0} en cours ...", bovpres.NumeroBovin.IdentifiantBovinFormatted)

            ' Mise à jour des informations
            BovinPresenteExtractor.DetermineCategorie(bovpres)
            bovpres.EvaluateAlertes()
            bovpres.NettoyerPerfLaitieres()
            ' Each animal is unchecked once it has been processed. An animal whose save fails is
            ' checked again, so failures stay selected for another run. Reload runs after every
            ' save attempt, whether or not it succeeded.
            bovpres.Selected = False

            ' Si le bovin est modifié, on le met à jour.
            If bovpres.IsDirty Then

                ' Enregistrement des informations.
                If bovpres.SaveToDatabase() Then
                    nbUpdate += 1
                Else
                    nbErreurs += 1
                    bovpres.Selected = True
                End If

                ' Réinitialisation du bovin
                bovpres.Reload()

            End If

            ' The counter starts at 1, so the bar shows the animal being processed, not the number
            ' already finished.
            idxProgress += 1
        Next

        ' Reset barre de progression
        ProgressBarReset()

        ' On efface les statusbars
        StatusClearInfo()

        ' On rétablit le curseur par défaut
        CursorSetDefaut()

        ' On rafraichit l'affichage
        dBindListeBovin.ResetBindings(False)

        ' On met à jour les compteurs
        CompteElements()

        ' Message de confirmation.
        UserMessage.MessageInformation(
            "Actualisation terminée",
            "Le traitement d'actualisation de(s) {0} bovin(s) s'est terminé avec succès." & Environment.NewLine &
            "Bilan :" & Environment.NewLine &
            "{1} bovin(s) modifié(s)." & Environment.NewLine &
            "{2} bovin(s) non modifié(s)." & Environment.NewLine &
            "{3} bovin(s) en erreur(s)." & Environment.NewLine,
            nbTotal,
            nbUpdate,
            nbTotal - nbUpdate - nbErreurs,
            nbErreurs)

    End Sub

#End Region

#Region " Évènement actualiser les Perf Laitières "

    Private Sub btnActualiserPerfLait_Click(sender As Object, e As System.EventArgs) Handles btnActualiserPerfLait.Click

        ' Récupération du bovin
        Dim bovPres As BovinPresente = dBindBovin.Current
        If bovPres IsNot Nothing Then

            ' Curseur en mode attente
            CursorSetHourglass()

            ' Mise à jour des informations laitières
            BovinPresenteExtractor.ChargePerformancesLaitieres(bovPres)

            bovPres.EvaluateAlertes()
            bovPres.NettoyerPerfLaitieres()

            ' Mise à jour de l'affichage.
            MajAfficheBovin()

            ' Curseur par défaut
            CursorSetDefaut()
        End If
    End Sub

#End Region

#Region " Event double click sur GridviewListeBovin "

    ''' <summary>
    ''' Any open entry is reset first, which may offer to save it. A copy is then loaded, so edits
    ''' in the panel leave the list item unchanged until Modify replaces it.
    ''' </summary>
    Private Sub dGridBovins_CellDoubleClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dGridBovins.CellDoubleClick
        If _Mode <> ModeMajObjet.Aucun Then ResetMajBovin()
        Dim bovin As BovinPresente = TryCast(dBindListeBovin.Current, BovinPresente)

        If bovin IsNot Nothing Then
            ' On charge le bovin dans le panneau de saisie
            _Mode = ModeMajObjet.Modification
            dBindBovin.DataSource = bovin.Copy()
            MajAfficheBovin()
        End If
    End Sub

#End Region

#Region " On compte les éléments "

    ''' <summary>
    ''' When no list is loaded, the status shows zeros, and the badge and the refresh button keep
    ''' their previous state.
    ''' </summary>
    Protected Overrides Sub OnCompteElements(e As EventArgs)
        MyBase.OnCompteElements(e)

        If _ColBovin Is Nothing Then
            StatusSetInfo(FormIcons.Information, "Nb bovins : {0}  -  Nb bovins sélectionnés : {1}", 0, 0)
        Else
            StatusSetInfo(FormIcons.Information, "Nb bovins : {0}  -  Nb bovins sélectionnés : {1}", _ColBovin.Count, _ColBovin.NombreTotalSelectionne)

            ' Badge perso, champs multi-sélection
            multiSelBovins.LinkedElementsCount = _ColBovin.Count

            ' Actualisation activée si éléments sélectionnés
            btnActualiserListe.Enabled = _ColBovin.NombreTotalSelectionne > 0

        End If

    End Sub

#End Region

#Region " On gère l'état d'avancement de la saisie "

    ''' <summary>
    ''' The save prompt depends only on DataState. It appears for any loaded animal that is neither
    ''' Unchanged nor Deleted, that is a new or modified one. Yes saves through the add or modify
    ''' handler that matches the current mode.
    ''' </summary>
    Private Sub ResetMajBovin()

        ' Le bovin en cours dans le panneau de saisie
        Dim bovpres As BovinPresente = TryCast(dBindBovin.Current, BovinPresente)
        If bovpres IsNot Nothing AndAlso
            Not bovpres.DataState = DataState.Unchanged AndAlso
            Not bovpres.DataState = DataState.Deleted Then

            ' Message à l'utilisateur
            If UserMessage.MessageQuestion(MessageQuestionType.YesNo, "Les données ont été modifiées !", _
                "Les données du bovin {0} ont été modifiées.".ToFormatInvariant(bovpres.NumeroBovinComplet) & Environment.NewLine & _
                 "Voulez-vous enregistrer ces modifications ?") = UserMessageResponse.Yes Then

                ' On enregistre la saisie en cours
                If _Mode = ModeMajObjet.Ajout Then
                    ' After this, the source is set to a type, so Current becomes Nothing and the
                    ' panel hides. A second call does not prompt again.
                    Btn_AjouterBovin_Click(Me, EventArgs.Empty)
                ElseIf _Mode = ModeMajObjet.Modification Then
                    Btn_ModifierBovin_Click(Me, EventArgs.Empty)
                End If
            End If
        End If

        ' On met à jour la source de données avec un type.
        dBindBovin.DataSource = GetType(BovinPresente)

        ' On modifie l'état du mode d'utilisation
        _Mode = ModeMajObjet.Aucun

        ' On met à jour la zone de saisie.
        MajAfficheBovin()
    End Sub

#End Region

#Region " On gère l'affichage du panneau de saisie BOVIN "

    ''' <summary>
    ''' The panel is shown only when an animal is loaded and the mode is not Aucun.
    ''' </summary>
    Private Sub MajAfficheBovin()

        ' Récupération du bovin
        Dim bovPres As BovinPresente = TryCast(dBindBovin.Current, BovinPresente)

        ' On affiche ou masque le panneau
        If bovPres Is Nothing Or _Mode = ModeMajObjet.Aucun Then

            ' Masquage du panneau
            Pan_MajBovin.Visible = False

            ' Paramétrage de l'affichage
            ctlBovin_LoadBovin.PaysBovinEnabled = True
            ctlBovin_LoadBovin.NumeroBovinEnabled = True

            ' Gestion de la visibilité des boutons.
            btnAddBovin.Enabled = True
            hdrIdentite.ValuesPrimary.Description = String.Empty
            Btn_AjouterBovin.Enabled = True
            Btn_ModifierBovin.Enabled = False
            Btn_SupprimerBovin.Enabled = False
            Btn_SavePanneauBovin.Enabled = False
            Btn_PrintPanneauBovin.Enabled = False
            Btn_EffacerBovin.Enabled = False
        Else
            ' On a saisit un bovin

            ' Réinitialisation du contrôle de saisie.
            ctlBovin_LoadBovin.ResetBovin()

            ctlBovin_LoadBovin.PaysBovinEnabled = False
            ctlBovin_LoadBovin.NumeroBovinEnabled = False

            btnAddBovin.Enabled = False
            Btn_PrintPanneauBovin.Enabled = True
            Btn_EffacerBovin.Enabled = True

            ' In add mode the animal is not saved yet, so delete, save panel and print are
            ' disabled here. This overrides the print and clear settings made just above.
            If _Mode = ModeMajObjet.Ajout Then

                Btn_AjouterBovin.Enabled = True
                Btn_ModifierBovin.Enabled = False
                Btn_SupprimerBovin.Enabled = False
                Btn_SavePanneauBovin.Enabled = False
                Btn_PrintPanneauBovin.Enabled = False
                Btn_EffacerBovin.Enabled = True
            Else
                Btn_AjouterBovin.Enabled = False
                Btn_ModifierBovin.Enabled = True
                Btn_SupprimerBovin.Enabled = True
                Btn_SavePanneauBovin.Enabled = True
                Btn_PrintPanneauBovin.Enabled = True
                Btn_EffacerBovin.Enabled = True
            End If

            ' Libellé identification
            hdrIdentite.ValuesPrimary.Description = "ID : {0}".ToFormatInvariant(bovPres.IdBovin)


            MajAfficheBovinPerformance(bovPres)

            ' Libellé alertes
            hdrAlertes.ValuesPrimary.Description = "Nb. alertes : {0}".ToFormatInvariant(bovPres.NombreAlertes)

            ' On actualise l'affichage
            dBindBovin.ResetBindings(False)

            Pan_MajBovin.Visible = True

            CompteElements()
            MajAfficheAlertes()
        End If
    End Sub

#End Region

#Region " On met à jour les différents bouttons de gestion des alertes "

    ''' <summary>
    ''' Raise is enabled only for an alert that is not raised, and reactivate only for a raised one.
    ''' These are the same conditions the click handlers check.
    ''' </summary>
    Private Sub MajAfficheAlertes()

        ' Récupération de l'alerte du bovin
        Dim al As AlerteBovinPresente = dBindAlertes.Current

        ' S'il n'y a aucune alerte en cours
        If al Is Nothing Then
            btnLeverAlerte.Enabled = False
            btnReactiverAlerte.Enabled = False
            btnDetailAlerte.Enabled = False
        Else
            btnLeverAlerte.Enabled = Not al.EstLevee
            btnReactiverAlerte.Enabled = al.EstLevee
            btnDetailAlerte.Enabled = True
        End If

    End Sub

#End Region

#Region " On gère l'affichage des données de performances du bovin "

    ''' <summary>
    ''' Category decides whether milk data applies: VL and VT show it with the lactation rank, GL
    ''' shows it without the rank, and any other code hides it. The performance type then selects
    ''' one of three flags: MC and MCM set showPerfLaitMC, FV sets showPerfLaitMCM, and XX sets
    ''' showPerfLaitFV.
    ''' </summary>
    Private Sub MajAfficheBovinPerformance(bov As BovinPresente)

        Dim showPerfLait As Boolean
        Dim showPerfLaitGM As Boolean = True
        Dim showPerfLaitMC As Boolean
        Dim showPerfLaitMCM As Boolean
        Dim showPerfLaitFV As Boolean

        If bov Is Nothing Then
            showPerfLait = False
            showPerfLaitMC = False
        Else
            ' When the animal is Nothing, every field below is hidden or disabled, because
            ' showPerfLait is False.
            Select Case bov.CodeCategorie
                Case "VL", "VT"
                    ' Génisse d'élèvage ou vache adulte.
                    showPerfLait = True
                    showPerfLaitGM = True

                Case "GL"
                    showPerfLait = True
                    showPerfLaitGM = False

                Case Else
                    showPerfLait = False
                    showPerfLaitGM = False

            End Select
            Select Case bov.TypePerformanceLaitiere
                Case "MC", "MCM"
                    showPerfLaitMC = True
                    showPerfLaitMCM = False
                    showPerfLaitFV = False

                Case "FV"
                    showPerfLaitMC = False
                    showPerfLaitMCM = True
                    showPerfLaitFV = False

                Case "XX"
                    showPerfLaitMC = False
                    showPerfLaitMCM = False
                    showPerfLaitFV = True

                Case Else
                    showPerfLaitMC = False
                    showPerfLaitMCM = False
                    showPerfLaitFV = False

            End Select
        End If

        ' Resulting layout when milk data applies. With MC or MCM, the control date, lactation
        ' number and best control are shown. With FV or XX, only the type list, refresh button and
        ' rank remain. With any other type, lactation number, duration, milk, TB and TA are shown.
        cmbTypePerfLaitiere.ListeEnabled = showPerfLait
        btnActualiserPerfLait.Enabled = showPerfLait
        txtNbRangLactActuelle.TextEnabled = showPerfLait And showPerfLaitGM
        DtPick_PerfLaitDtControle.Visible = showPerfLait And showPerfLaitMC
        txtNbPerfNumLact.Visible = showPerfLait And Not (showPerfLaitMCM Or showPerfLaitFV)
        txtNbPerfDureeLact.Visible = showPerfLait And Not (showPerfLaitMC Or showPerfLaitMCM Or showPerfLaitFV)
        txtNbPerfLait.Visible = showPerfLait And Not (showPerfLaitMC Or showPerfLaitMCM Or showPerfLaitFV)
        txtNbPerfTB.Visible = showPerfLait And Not (showPerfLaitMC Or showPerfLaitMCM Or showPerfLaitFV)
        txtNbPerfTA.Visible = showPerfLait And Not (showPerfLaitMC Or showPerfLaitMCM Or showPerfLaitFV)
        txtNbLaitMeilleurCtle.Visible = showPerfLait And showPerfLaitMC
    End Sub

#End Region

#Region " Procedure de chargement de la liste de bovins "

    Private Sub LoadListeBovin()
        ' On sauvegarde les modifications éventuelles
        ResetMajBovin()

        ' Chargement de la liste des bovins pour l'événement.
        Dim evh As Evenement = TryCast(dBindEvenement.Current, Evenement)

        ' Without an event, an empty collection is created instead of Nothing, so later adds and
        ' counts still have a list to work on.
        If evh Is Nothing Then
            dBindListeBovin.DataSource = GetType(BovinPresente)
            _ColBovin = BovinPresenteCollection.NewInstance
        Else
            ' Every animal starts unchecked, so the batch refresh only touches animals the user
            ' checks.
            _ColBovin = BovinPresenteCollection.Load(evh)

            ' Tous les bovins sont décochés par défaut
            _ColBovin.SelectNone()

            ' Mise à jour du binding avec la grid de sélection
            dBindListeBovin.DataSource = _ColBovin
        End If
        ' On compte les éléments
        CompteElements()
    End Sub

#End Region

#Region " Procédure de chargement de la liste des manifestations "

    ''' <summary>
    ''' The open entry is reset first, so changing the year offers to save pending edits before the
    ''' list is replaced.
    ''' </summary>
    Private Sub LoadComboManifestation()
        ' On sauvegarde les modifications éventuelles
        ResetMajBovin()

        ' L'année en cours
        If ctlAnnee.Annee Is Nothing Then
            cmbManifestation.Clear()

        Else
            ' Liste des différentes manifestations de l'année
            Dim manifs As EvenementCollection = EvenementCollection.Load(ctlAnnee.Annee)

            ' On charge les comptes-rendus dans le combo de l'année
            Dim itms As New IntegerComboItemCollection
            For Each man As Evenement In manifs
                itms.Add(man.IdEvenement, man.Titre, man)
            Next
            cmbManifestation.Initialize(itms)
        End If

        ' S'il n'y a pas de manifestation pour l'année en cours, on désactive toute la zone de saisie
        If cmbManifestation.Count = 0 Then
            ' With no event for the year, the whole list zone is disabled. The list is still
            ' reloaded, and it ends up empty.
            hdrListeBovins.Enabled = False
        Else
            hdrListeBovins.Enabled = True
            cmbManifestation.Select()

        End If

        ' On charge la liste des bovins.
        LoadListeBovin()
    End Sub

#End Region

#Region " Ouverture de la fenêtre de détail des actions de l'alerte "

    ''' <summary>
    ''' Ouverture de la fenêtre de gestion de détail d'une alerte.
    ''' Cette boîte est uniquement disponible si l'on gère une entité existante ou un ajout.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub OuvrirDetailAlerte()

        ' L'alerte sélectionnée
        Dim alerte As AlerteBovinPresente = dBindAlertes.Current

        ' Le bovin en cours 
        Dim bov As BovinPresente = dBindBovin.Current

        ' The dialog opens only when both an alert and an animal are current.
        If alerte IsNot Nothing AndAlso bov IsNot Nothing Then
            ' On effectue la mise à jour de l'alerte
            Using detailAlerte As New MajAlerte(alerte, bov)

                ' Affichage de la boîte de saisie
                detailAlerte.ShowDialog(InitialFormPosition.CenterParent)

            End Using
        End If

    End Sub

#End Region

#Region " Gestion de l'affichage des totaux "

    ''' <summary>
    ''' The header count follows every list change, including adds, removals and a new data source.
    ''' </summary>
    Private Sub dBindListeBovin_ListChanged(sender As Object, e As System.ComponentModel.ListChangedEventArgs) Handles dBindListeBovin.ListChanged
        hdrListeBovins.ValuesPrimary.Description = "Nb : {0}".ToFormatInvariant(dBindListeBovin.Count)
    End Sub

#End Region

#Region " On change d'alerte "

    ''' <summary>
    ''' Pending grid edits are committed before the alert buttons are re-evaluated.
    ''' </summary>
    Private Sub dBindAlertes_CurrentChanged(sender As Object, e As System.EventArgs) Handles dBindAlertes.CurrentChanged

        ' On met à jour l'entité qui est en cours de saisie
        dBindAlertes.EndEdit()

        ' On met à jour la liste des alertes
        If TypeOf dBindAlertes.Current Is AlerteBovinPresente Then
            MajAfficheAlertes()
        End If

    End Sub

#End Region

#Region " Double click ouvre le détail de l'alerte "

    Private Sub dGridAlertes_DoubleClick(sender As Object, e As EventArgs) Handles dGridAlertes.DoubleClick
        OuvrirDetailAlerte()
    End Sub

#End Region

#Region " Gestion de la proprieté 'Sélectionné' "

    ''' <summary>
    ''' Procédure permettant de gérer l'état de la cellule de la DgridView qui reçoit un click. Cette procédure permet d'appliquer immédiatement l'état de la cellule au bovin.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub dGridListeBovins_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles dGridBovins.CurrentCellDirtyStateChanged

        ' On quitte si ce n'est pas la colonne de sélection
        If TypeOf CType(sender, GallaTor.Winforms.Krypton.Controls.DataGridView).CurrentCell Is System.Windows.Forms.DataGridViewCheckBoxCell Then
            ' A checkbox cell normally pushes its value to the bound item only when the cell is
            ' left. Committing here applies the click at once, so the selection counter and the
            ' refresh button follow each click.
            dGridBovins.CommitEdit(DataGridViewDataErrorContexts.Commit)

            ' On met à jour les compteurs
            CompteElements()

            ' On réinitialise le bovin
            dBindListeBovin.ResetCurrentItem()

        End If

    End Sub

    Private Sub dGridListeBovins_DataSourceChanged(sender As Object, e As EventArgs) Handles dGridBovins.DataSourceChanged
        ' Mise à jour du compteur
        CompteElements()
    End Sub

#End Region

#Region " Evènement changement d'année "

    ''' <summary>
    ''' Refresh is suspended and resumed only when painting was not already suspended, so an outer
    ''' suspension is not ended early by this handler.
    ''' </summary>
    Private Sub ctlAnnee_AnneeChanged(sender As System.Object, e As System.EventArgs) Handles ctlAnnee.AnneeChanged

        ' On ne mémorise pas le dessin de la zone principale
        Dim paint As Boolean = MyBase.PaintingSuspend

        ' On se met en mode sablier
        CursorSetHourglass()

        ' On commence par suspendre le refresh
        If Not paint Then SuspendRefresh()

        ' On charge la liste des manifestations
        LoadComboManifestation()

        ' On reset la suspension de l'image
        If Not paint Then ResumeRefresh()

        ' On rétablit la flêche
        CursorSetDefaut()

    End Sub

#End Region

#Region " Evènement - Choix Manifestation "

    ''' <summary>
    ''' The same suspension rule as the year change applies, so a surrounding suspension is left in
    ''' place.
    ''' </summary>
    Private Sub cmbManifestation_ValueChanged(sender As System.Object, e As System.EventArgs) Handles cmbManifestation.ValueChanged

        ' On ne mémorise pas le dessin de la zone principale
        Dim paint As Boolean = MyBase.PaintingSuspend
        Me.Cursor = Cursors.WaitCursor

        ' On commence par suspendre le refresh
        If Not paint Then SuspendRefresh()

        ' Evènement en cours.
        Dim evh As Evenement = cmbManifestation.SelectedModel

        ' With no event, the binding is given a type, so Current is Nothing and the list loads
        ' empty.
        If evh Is Nothing Then
            dBindEvenement.DataSource = GetType(Evenement)
        Else
            dBindEvenement.DataSource = evh
        End If

        ' Mise à jour de la liste des bovins.
        LoadListeBovin()

        ' On reset la suspension de l'image
        If Not paint Then ResumeRefresh()
        Me.Cursor = Cursors.Default

    End Sub

#End Region

#Region " Evènement - Changement de catégorie sur la zone de gestion d'un bovin "

    ''' <summary>
    ''' Evènement lancé lorsque l'on change sa catégorie dans la liste des bovins. Dans ce cas, il convient de 
    ''' réinitialiser le tableau des performances laitière afin d'adapter l'affichage ou le masquage des données spécifiques.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmbCategorie_ValueChanged(sender As Object, e As EventArgs) Handles cmbCategorie.ValueChanged
        ' The edit is committed first, so CodeCategorie holds the newly chosen category when the
        ' milk fields are recomputed.
        dBindBovin.EndEdit()

        Dim bovpres As BovinPresente = TryCast(dBindBovin.Current, BovinPresente)
        If bovpres IsNot Nothing Then
            MajAfficheBovinPerformance(bovpres)
        End If

    End Sub

#End Region

End Class
