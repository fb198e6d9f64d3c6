' Edits one ATM debt-transfer bordereau for the organisme and year set by the host, moving between
' an empty mode, an add mode and an update mode held in _Mode. The host sets CodeAnnee and
' CodeOrganisme, then either passes an existing bordereau to LoadBord or lets the user press New.
' Each save, validation or deletion goes through the bordereau object, reloads it and raises
' BordereauTransDetteAtmUpdated so the host can refresh. The control then either reloads the
' bordereau, keeps it, or empties itself through Reset. MajCtl derives every button and group
' state from _Mode and the bordereau's flags, so each state change ends by calling it.
Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports GallaTor.UI.Core
Imports GallaTor.Winforms.Core
Imports GallaTor.Winforms.Krypton.Forms
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.UI

Namespace Facturation.Winforms.Krypton.Controls
Public NotInheritable Class CtlMajBordereauTransDetteAtm
    Inherits GallaTor.Winforms.Krypton.Controls.KryptonUserControl

    ''' <summary>
    ''' Raised after each successful create, modify, validate, unvalidate, delete or abandon-letter
    ''' action, carrying the bordereau and the kind of action performed.
    ''' </summary>
    Public Event BordereauTransDetteAtmUpdated As EventHandler(Of BordereauTransDetteAtmUpdatedEventArgs)
    Private Sub OnBordereauTransDetteAtmUpdated(ByVal e As BordereauTransDetteAtmUpdatedEventArgs)
        RaiseEvent BordereauTransDetteAtmUpdated(Me, e)
    End Sub

    ''' <summary>
    ''' Asks the host to show UI this control does not own. Handlers run synchronously, so callers
    ''' can reload the bordereau right after raising it, once the host's screen has closed.
    ''' </summary>
    Public Event BordereauTransDetteAtmActionRequested As EventHandler(Of BordereauTransDetteAtmEventArgs)
    Private Sub OnBordereauTransDetteAtmActionRequested(ByVal e As BordereauTransDetteAtmEventArgs)
        RaiseEvent BordereauTransDetteAtmActionRequested(Me, e)
    End Sub

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        _Mode = GallaTor.Objets.Core.ModeMajObjet.Vide
        ' Fills the campaign selector's years only outside the designer.
        If Not DesignMode Then
            ctlCampagne.FillAnnees(2009)
        End If

    End Sub

#Region "Propriétés"

    ''' <summary>
    ''' The bordereau being edited, which is also the data source of dBindBordereauATM. It is
    ''' Nothing in empty mode, and in update mode it holds the Copy made by LoadBord rather than the
    ''' caller's instance.
    ''' </summary>
    Private _BordTransDetteAtm As BordereauTransDetteAtm

    Private _Annee As GallaTor.Objets.References.Annee
    ''' <summary>
    ''' Returns an empty string when no year is set, and setting an empty value clears the year.
    ''' Unlike CodeOrganisme, setting it does not refresh the buttons, so New may look enabled while
    ''' a click still does nothing until a year exists.
    ''' </summary>
    Public Property CodeAnnee As String
        Get
            If _Annee IsNot Nothing Then Return _Annee.Notation2Chiffres
            Return String.Empty
        End Get
        Set(value As String)
            _Annee = If(String.IsNullOrEmpty(value), Nothing, New Annee(value))
        End Set
    End Property

    Private _Organisme As Lordaren.InterServices.Objets.Organisme
    ''' <summary>
    ''' Setting this looks the organisme up and refreshes the buttons, because New is enabled only
    ''' once an organisme is known.
    ''' </summary>
    Public Property CodeOrganisme As String
        Get
            If _Organisme IsNot Nothing Then Return _Organisme.IdOrganisme
            Return String.Empty
        End Get
        Set(value As String)
            _Organisme = If(String.IsNullOrEmpty(value), Nothing, Lordaren.InterServices.Objets.Organisme.GetOrganisme(value))
            MajCtl()
        End Set
    End Property

    ''' <summary>
    ''' Binding the source to the type rather than an instance keeps the bound fields' schema while
    ''' showing no item.
    ''' </summary>
    Public Sub Reset()
        _BordTransDetteAtm = Nothing
        dBindBordereauATM.DataSource = GetType(BordereauTransDetteAtm)
        _Mode = ModeMajObjet.Vide
        MajCtl()
    End Sub

    ''' <summary>
    ''' Throws on Nothing but silently does nothing when no organisme is selected. Otherwise it
    ''' binds a copy of the bordereau and enters update mode.
    ''' </summary>
    Public Sub LoadBord(ByVal bord As BordereauTransDetteAtm)
        If bord Is Nothing Then Throw New ArgumentNullException("bord")
        If _Organisme Is Nothing Then Exit Sub
        _BordTransDetteAtm = bord.Copy()
        dBindBordereauATM.DataSource = _BordTransDetteAtm
        _Mode = GallaTor.Objets.Core.ModeMajObjet.MAJ
        MajCtl()
    End Sub

    Private Sub MajCtl()
        ' Empty mode: only New remains usable, enabled as soon as an organisme is set.
        If _BordTransDetteAtm Is Nothing Or _Mode = ModeMajObjet.Vide Then
            Me.Btn_New.Enabled = _Organisme IsNot Nothing
            Me.Btn_Effacer.Visible = False
            Me.grpBoxCaracteristique.Visible = False
            Me.grpBoxComposition.Visible = False
            Me.Btn_Modifier.Visible = False
            Me.Btn_Supprimer.Visible = False
            Me.Btn_Imprimer.Visible = False
            btnPrintLettreAbandonCvo.Visible = False
            btnExportListeATM.Visible = False
        ElseIf _Mode = ModeMajObjet.Ajout Then
            Me.Btn_New.Enabled = False
            Me.Btn_Effacer.Visible = True
            Me.grpBoxCaracteristique.Visible = True
            Me.grpBoxCaracteristique.Values.Description = String.Empty
            Me.Btn_Creer.Visible = True
            Me.txtDtValidation.Visible = False
            Me.Btn_Valider.Visible = False
            Me.Btn_OterValidation.Visible = False
            Me.grpBoxComposition.Visible = False
            Me.Btn_Modifier.Visible = False
            Me.Btn_Supprimer.Visible = False
            Me.Btn_Imprimer.Visible = False
            btnPrintLettreAbandonCvo.Visible = False
            btnExportListeATM.Visible = False
        Else
            Me.Btn_New.Enabled = False
            Me.Btn_Effacer.Visible = True
            Me.grpBoxCaracteristique.Visible = True
            Me.grpBoxCaracteristique.Values.Description = ("ID: {0}").ToFormatInvariant(_BordTransDetteAtm.IdBordereauTransDetteAtm)
            Me.Btn_Creer.Visible = False
            Me.txtDtValidation.Visible = True
            Me.Btn_Valider.Visible = True
            Me.Btn_Valider.Enabled = Not _BordTransDetteAtm.HasValidation And _BordTransDetteAtm.NombreCotisations > 0
            Me.Btn_OterValidation.Visible = True
            Me.Btn_OterValidation.Enabled = _BordTransDetteAtm.HasValidation And Not _BordTransDetteAtm.HasEnvois
            ' Overrides the unconditional visibility set a few lines above, so the validation date
            ' shows only once validated.
            Me.txtDtValidation.Visible = _BordTransDetteAtm.HasValidation
            Me.grpBoxComposition.Visible = True
            Me.Btn_Modifier.Visible = True
            Me.Btn_Supprimer.Visible = True
            Me.Btn_Supprimer.Enabled = Not _BordTransDetteAtm.HasValidation
            Me.Btn_Imprimer.Visible = True
            Me.Btn_Imprimer.Enabled = _BordTransDetteAtm.NombreCotisations > 0
            btnPrintLettreAbandonCvo.Visible = True
            btnPrintLettreAbandonCvo.Enabled = _BordTransDetteAtm.HasValidation
            btnExportListeATM.Visible = True
            btnExportListeATM.Enabled = _BordTransDetteAtm.HasValidation
        End If


    End Sub

    ''' <summary>
    ''' The host shows the cotisation detail. The bordereau is then reloaded to pick up changes made
    ''' there, reported as a modification, and rebound through LoadBord so the buttons reflect the
    ''' new cotisation count.
    ''' </summary>
    Private Sub OpenCompositionBordereau()
        If _BordTransDetteAtm Is Nothing Then Exit Sub
        OnBordereauTransDetteAtmActionRequested(New BordereauTransDetteAtmEventArgs(_BordTransDetteAtm, BordereauTransDetteAtmAction.ShowDetailCotisations))
        _BordTransDetteAtm.Reload()
        OnBordereauTransDetteAtmUpdated(New BordereauTransDetteAtmUpdatedEventArgs(_BordTransDetteAtm, ActionRealiseSurObjet.Modification))
        LoadBord(_BordTransDetteAtm)
    End Sub

    Private _Mode As GallaTor.Objets.Core.ModeMajObjet

#End Region

#Region "Général"

#Region "Gestion Mode Ajout"

    ''' <summary>
    ''' Needs both an organisme and a year. The same year object serves as both accounting year and
    ''' campaign.
    ''' </summary>
    Private Sub Btn_New_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_New.Click
        If _Organisme IsNot Nothing AndAlso _Annee IsNot Nothing Then
            ParentCursorSetHourglass()
            Dim newBordereau As New BordereauTransDetteAtm With {.AnneeComptable = _Annee, .CodeOrganisme = _Organisme.IdOrganisme, .Campagne = _Annee}
            _BordTransDetteAtm = newBordereau
            dBindBordereauATM.DataSource = _BordTransDetteAtm
            Me.btnCompositionCotis.Focus()
            _Mode = GallaTor.Objets.Core.ModeMajObjet.Ajout
            MajCtl()
            ParentCursorSetDefaut()
        End If
    End Sub

    Private Sub Btn_Effacer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_Effacer.Click
        ParentCursorSetHourglass()
        Reset()
        ParentCursorSetDefaut()
    End Sub

#End Region

#End Region

    ''' <summary>
    ''' Without a bordereau this just empties the control. Otherwise the host produces the letter,
    ''' the bordereau is reported as modified, and the control is emptied afterwards.
    ''' </summary>
    Private Sub btnPrintLettreAbandonCvo_Click(sender As Object, e As EventArgs) _
        Handles btnPrintLettreAbandonCvo.Click
        If _BordTransDetteAtm Is Nothing Then
            Reset()
            Exit Sub
        End If
        ParentCursorSetHourglass()
        Dim msg As String = ("Chargement et ouverture des factures (pour l'impression) du bordereau {0} en cours ...").ToFormatInvariant(_BordTransDetteAtm.LibelleNumeroBordereauTransDetteAtmComplet)
        ParentStatusSetInfo(FormIcons.Ouvrir, msg)
        OnBordereauTransDetteAtmActionRequested(New BordereauTransDetteAtmEventArgs(_BordTransDetteAtm,
                                                                                    BordereauTransDetteAtmAction.
                                                                                        ShowPrintLettreAbandonCvo))
        ParentResetAllStatusInfo()
        ParentCursorSetDefaut()
        OnBordereauTransDetteAtmUpdated(New BordereauTransDetteAtmUpdatedEventArgs(_BordTransDetteAtm,
                                                                                   ActionRealiseSurObjet.Modification))
        Reset()
    End Sub

#Region "Gestion Mode Mise à jour"
    ''' <summary>
    ''' Opens a modal print preview for the current bordereau, centred on the parent form.
    ''' </summary>
    Private Sub Btn_Imprimer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_Imprimer.Click
        If Not _BordTransDetteAtm Is Nothing Then
            Using frmImpr As New Lordaren.Facturation.Winforms.Krypton.Forms.Editions.PrintEtatBordereauTransDetteAtm(_BordTransDetteAtm,
                                                                          "Facturation - Impression d'un bordereau de transfert de dette à l'A.T.M")
                frmImpr.ShowDialog(InitialFormPosition.CenterParent, ParentForm)
            End Using
        End If
    End Sub

    ''' <summary>
    ''' On a failed save the control stays in add mode with the user's entries intact. On success it
    ''' reloads, switches to update mode through LoadBord, then opens the composition screen
    ''' immediately so cotisations can be attached.
    ''' </summary>
    Private Sub Btn_Creer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Creer.Click
        If Not _BordTransDetteAtm Is Nothing Then
            ParentCursorSetHourglass()
            Dim msg As String = ("Enregristrement de la création du bordereau de transfert de dette ATM {0} en cours ...").ToFormatInvariant(_BordTransDetteAtm.LibelleNumeroBordereauTransDetteAtmComplet)
            ParentStatusSetInfo(GallaTor.UI.Core.FormIcons.Disquette, msg)
            If Not _BordTransDetteAtm.SaveToDatabase() Then
                ParentCursorSetDefaut()
                ParentResetAllStatusInfo()
                Exit Sub
            End If
            _BordTransDetteAtm.Reload()
            OnBordereauTransDetteAtmUpdated(New BordereauTransDetteAtmUpdatedEventArgs(_BordTransDetteAtm, ActionRealiseSurObjet.Creation))
            LoadBord(_BordTransDetteAtm)
            ParentCursorSetDefaut()
            ParentResetAllStatusInfo()
            OpenCompositionBordereau()
        End If
    End Sub

    ''' <summary>
    ''' After a successful save the control is emptied rather than kept loaded, unlike validation
    ''' changes, which keep the bordereau displayed.
    ''' </summary>
    Private Sub Btn_Modifier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Modifier.Click
        If Not _BordTransDetteAtm Is Nothing Then
            ParentCursorSetHourglass()
            ParentStatusSetInfo(FormIcons.Disquette, ("Enregristrement de la modification du bordereau de transfert de dette ATM {0} en cours ...").ToFormatInvariant(_BordTransDetteAtm.LibelleNumeroBordereauTransDetteAtmComplet))
            If Not _BordTransDetteAtm.SaveToDatabase() Then
                ParentCursorSetDefaut()
                ParentResetAllStatusInfo()
                Exit Sub
            End If
            _BordTransDetteAtm.Reload()
            OnBordereauTransDetteAtmUpdated(New BordereauTransDetteAtmUpdatedEventArgs(_BordTransDetteAtm, ActionRealiseSurObjet.Modification))
            Reset()
            ParentCursorSetDefaut()
            ParentResetAllStatusInfo()
        End If
    End Sub

    ''' <summary>
    ''' No null check: this relies on the button existing only in update mode, where a bordereau is
    ''' always loaded. MajCtl at the end keeps the same bound instance instead of recopying it.
    ''' </summary>
    Private Sub Btn_OterValidation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_OterValidation.Click
        ParentCursorSetHourglass()
        ParentStatusSetInfo(FormIcons.Disquette, ("Enregristrement de la suppression de la validation du bordereau de transfert de dette ATM {0} en cours ...").ToFormatInvariant(_BordTransDetteAtm.LibelleNumeroBordereauTransDetteAtmComplet))
        _BordTransDetteAtm.OterValidationBordereauAtm()
        If Not _BordTransDetteAtm.SaveToDatabase() Then
            ParentCursorSetDefaut()
            ParentResetAllStatusInfo()
            Exit Sub
        End If
        _BordTransDetteAtm.Reload()
        OnBordereauTransDetteAtmUpdated(New BordereauTransDetteAtmUpdatedEventArgs(_BordTransDetteAtm, ActionRealiseSurObjet.Modification))
        MajCtl()
        ParentCursorSetDefaut()
        ParentResetAllStatusInfo()
    End Sub

    ''' <summary>
    ''' Same sequence as removing validation: change the state in memory, save, reload, notify, then
    ''' recompute the buttons. A failed save returns early and leaves the controls as they were.
    ''' </summary>
    Private Sub Btn_Valider_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Valider.Click
        ParentCursorSetHourglass()
        ParentStatusSetInfo(FormIcons.Disquette, ("Enregristrement de la validation du bordereau de transfert de dette ATM {0} en cours ...").ToFormatInvariant(_BordTransDetteAtm.LibelleNumeroBordereauTransDetteAtmComplet))
        _BordTransDetteAtm.ValiderBordereauAtm()
        If Not _BordTransDetteAtm.SaveToDatabase() Then
            ParentCursorSetDefaut()
            ParentResetAllStatusInfo()
            Exit Sub
        End If
        _BordTransDetteAtm.Reload()
        OnBordereauTransDetteAtmUpdated(New BordereauTransDetteAtmUpdatedEventArgs(_BordTransDetteAtm, ActionRealiseSurObjet.Modification))
        MajCtl()
        ParentCursorSetDefaut()
        ParentResetAllStatusInfo()
    End Sub

    ''' <summary>
    ''' Delete must succeed before the save is attempted. A failed Delete leaves the bordereau
    ''' loaded, while a failed save still empties the control.
    ''' </summary>
    Private Sub Btn_Supprimer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Supprimer.Click
        If _BordTransDetteAtm Is Nothing Then Exit Sub
        ParentCursorSetHourglass()
        ParentStatusSetInfo(FormIcons.Disquette, ("Enregristrement de la suppression du bodereau de transfert de dette ATM {0} en cours ...").ToFormatInvariant(_BordTransDetteAtm.LibelleNumeroBordereauTransDetteAtmComplet))
        If Not _BordTransDetteAtm.Delete Then
            ParentCursorSetDefaut()
            ParentResetAllStatusInfo()
            Exit Sub
        End If
        If Not _BordTransDetteAtm.SaveToDatabase() Then
            ParentCursorSetDefaut()
            ParentResetAllStatusInfo()
            Reset()
            Exit Sub
        End If
        OnBordereauTransDetteAtmUpdated(New BordereauTransDetteAtmUpdatedEventArgs(_BordTransDetteAtm, ActionRealiseSurObjet.Suppression))
        Reset()
        ParentCursorSetDefaut()
        ParentResetAllStatusInfo()
    End Sub

    Private Sub btnCompositionCotis_Click(sender As Object, e As EventArgs) Handles btnCompositionCotis.Click
        OpenCompositionBordereau()
    End Sub

    ''' <summary>
    ''' Cancelling the folder dialog or getting an empty path aborts before any file is written. An
    ''' envoi is recorded only if the files were created and the user confirms. It is dated today
    ''' without a time part and tagged with the current user. After it is saved, the reload and
    ''' ResetBindings refresh the bound fields, and MajCtl then disables Remove Validation because
    ''' the bordereau now has an envoi.
    ''' </summary>
    Private Sub btnExportListeATM_Click(sender As Object, e As EventArgs) Handles btnExportListeATM.Click
        dialFolder.Description = "Choisissez l'emplacement où les fichiers d'export des impayés ATM seront générés."
        If dialFolder.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
        Dim tmp As String = dialFolder.SelectedPath
        If String.IsNullOrEmpty(tmp) Then Exit Sub
        Dim folder As New System.IO.DirectoryInfo(tmp)
        ParentCursorSetHourglass()
        ParentStatusSetInfo(FormIcons.Disquette, "Création des fichiers d'impayés pour l'ATM ...")
        Dim export As New Lordaren.Facturation.Process.Export.ExportXlsImpayeAtmV2(folder, _BordTransDetteAtm)
        If export.CreateFiles() Then
            If UserMessage.MessageQuestion(MessageQuestionType.OuiNon, "Enregistrer cet envoi ?", "Voulez-vous enregistrer cet envoi à l'ATM ?") = UserMessageResponse.Oui Then
                Dim envoi As New BordereauTransDetteAtmEnvoi(_BordTransDetteAtm, Date.Now.Date, CurrentUser.NomUtilisateur)
                envoi.SaveToDatabase()
                _BordTransDetteAtm.Reload()
                dBindBordereauATM.ResetBindings(False)
                MajCtl()
            End If
        End If
        ParentCursorSetDefaut()
        ParentResetAllStatusInfo()
    End Sub

#End Region


End Class
End Namespace
