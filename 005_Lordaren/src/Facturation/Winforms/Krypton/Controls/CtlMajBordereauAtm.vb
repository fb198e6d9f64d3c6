' Provides a Krypton user control for creating and editing one ATM reversal slip (BordereauAtm)
' for a chosen organisme and accounting year. The caller sets CodeAnnee and CodeOrganisme first,
' then either passes an existing slip to LoadBord or lets the user press New. After every state
' change, MajCtl sets which buttons and groups are shown from _Mode, _BordAtm and _Organisme.
' Save, validate, unvalidate and delete act through the slip object and then raise
' BordereauAtmUpdated. Detail and bilan views are shown by the host when
' BordereauAtmActionRequested is raised, and the control reloads the slip afterwards.
Imports GallaTor.Extensions
Imports GallaTor.Objets.References
Imports GallaTor.Winforms.Krypton.Forms
Imports GallaTor.UI.Core
Imports Lordaren.InterServices.Objets
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.UI
Imports GallaTor.Objets.Core
Imports GallaTor.Winforms.Krypton
Imports Lordaren.Facturation.Winforms.Krypton.Forms.Editions

Namespace Facturation.Winforms.Krypton.Controls

  Public NotInheritable Class CtlMajBordereauAtm
    Inherits GallaTor.Winforms.Krypton.Controls.KryptonUserControl

#Region "Evènements publics"
    ''' <summary>
    ''' Raised after a successful create, modify, validate, unvalidate or delete, and after a detail
    ''' or bilan request returns, carrying the slip and the kind of action performed.
    ''' </summary>
    Public Event BordereauAtmUpdated As EventHandler(Of BordereauAtmUpdatedEventArgs)

    Private Sub OnBordereauAtmUpdated(ByVal e As BordereauAtmUpdatedEventArgs)
      RaiseEvent BordereauAtmUpdated(Me, e)
    End Sub

    ''' <summary>
    ''' Handlers run before the raising method continues, so the slip is reloaded only after the
    ''' host has finished showing the requested view.
    ''' </summary>
    Public Event BordereauAtmActionRequested As EventHandler(Of BordereauAtmEventArgs)

    Private Sub OnBordereauAtmActionRequested(ByVal e As BordereauAtmEventArgs)
      RaiseEvent BordereauAtmActionRequested(Me, e)
    End Sub

#End Region

#Region "Champs privés"

    ''' <summary>
    ''' Set by LoadBord from bord.Copy or by Btn_New to a new slip, and cleared by Reset; most
    ''' handlers do nothing when it is Nothing.
    ''' </summary>
    Private _BordAtm As BordereauAtm
    Private _Annee As Annee
    Private _Organisme As Organisme
    ''' <summary>
    ''' Initialise hides the editing groups, Create shows only the creation path, and Modify shows
    ''' validation, composition, delete and print.
    ''' </summary>
    Private _Mode As ModeMajObjet

#End Region

#Region "Constructeur"

    Public Sub New()
      InitializeComponent()
      _Mode = ModeMajObjet.Initialise
    End Sub

#End Region

#Region "Propriétés"

    ''' <summary>
    ''' The getter returns an empty string when no year is set.
    ''' </summary>
    Public Property CodeAnnee() As String
      Get
        If _Annee IsNot Nothing Then Return _Annee.Notation2Chiffres
        Return String.Empty
      End Get
      Set(ByVal value As String)
        ' Unlike CodeOrganisme, this setter does not call MajCtl, because the year only matters
        ' once New is clicked.
        _Annee = If(String.IsNullOrEmpty(value), Nothing, New Annee(value))
      End Set
    End Property

    Public Property CodeOrganisme() As String
      Get
        If _Organisme IsNot Nothing Then Return _Organisme.IdOrganisme
        Return String.Empty
      End Get
      Set(ByVal value As String)
        ' An empty value clears the organisme, and MajCtl then disables New; otherwise the
        ' organisme is looked up by its id.
        _Organisme = If(String.IsNullOrEmpty(value), Nothing, Organisme.GetOrganisme(value))
        MajCtl()
      End Set
    End Property

#End Region

#Region "Méthodes publiques"

    ''' <summary>
    ''' Returns the control to its initial state; binding to the type rather than an instance keeps
    ''' the bound fields' structure while showing no data.
    ''' </summary>
    Public Sub Reset()
      _BordAtm = Nothing
      dBindBordereauATM.DataSource = GetType(BordereauAtm)
      _Mode = ModeMajObjet.Initialise
      MajCtl()
    End Sub

    ''' <summary>
    ''' The slip is ignored unless an organisme is already set, so CodeOrganisme must be assigned
    ''' before loading. After each save this method is called again with the current slip, which
    ''' rebinds the reloaded data and switches to Modify.
    ''' </summary>
    Public Sub LoadBord(ByVal bord As BordereauAtm)
      If bord Is Nothing Then
        Throw New ArgumentNullException(NameOf(bord))
      End If
      If _Organisme IsNot Nothing Then
        _BordAtm = bord.Copy
        dBindBordereauATM.DataSource = _BordAtm
        _Mode = ModeMajObjet.Modify
        MajCtl()
      End If
    End Sub

#End Region

#Region "Méthodes privées"

    ''' <summary>
    ''' Example in Modify mode: with HasValidation False and 0 elements, Valider and Imprimer are
    ''' disabled and Supprimer is enabled. After validation with 3 elements, Valider and Supprimer
    ''' are disabled, OterValidation and Imprimer are enabled, and the validation date is shown.
    ''' </summary>
    Private Sub MajCtl()
      ' A missing slip is treated the same as Initialise mode, so only New can be used, and only
      ' when an organisme is set.
      If (_BordAtm Is Nothing) Or (_Mode = ModeMajObjet.Initialise) Then
        Btn_New.Enabled = (_Organisme IsNot Nothing)
        Btn_Effacer.Visible = False
        grpBoxCaracteristique.Visible = False
        grpBoxComposition.Visible = False
        Btn_Modifier.Visible = False
        Btn_Supprimer.Visible = False
        Btn_Imprimer.Visible = False
      Else
        If _Mode = ModeMajObjet.Create Then
          Btn_New.Enabled = False
          Btn_Effacer.Visible = True
          grpBoxCaracteristique.Visible = True
          ' The slip has no id before it is saved, so the group caption is left blank in Create
          ' mode.
          grpBoxCaracteristique.Values.Description = String.Empty
          Btn_Creer.Visible = True
          txtDtValidation.Visible = False
          Btn_Valider.Visible = False
          Btn_OterValidation.Visible = False
          grpBoxComposition.Visible = False
          Btn_Modifier.Visible = False
          Btn_Supprimer.Visible = False
          Btn_Imprimer.Visible = False
        Else
          Btn_New.Enabled = False
          Btn_Effacer.Visible = True
          grpBoxCaracteristique.Visible = True
          grpBoxCaracteristique.Values.Description = "ID: {0}".ToFormatInvariant(_BordAtm.IdBordereauAtm)
          Btn_Creer.Visible = False
          txtDtValidation.Visible = True
          Btn_Valider.Visible = True
          ' Validation needs at least one element and no existing validation.
          Btn_Valider.Enabled = (Not _BordAtm.HasValidation) And (_BordAtm.NombreElements > 0)
          Btn_OterValidation.Visible = True
          Btn_OterValidation.Enabled = _BordAtm.HasValidation
          ' This overrides the earlier Visible = True, so the date box appears only for a
          ' validated slip.
          txtDtValidation.Visible = _BordAtm.HasValidation

          grpBoxComposition.Visible = True
          Btn_Modifier.Visible = True
          Btn_Supprimer.Visible = True
          Btn_Supprimer.Enabled = Not _BordAtm.HasValidation
          Btn_Imprimer.Visible = True
          Btn_Imprimer.Enabled = (_BordAtm.NombreElements > 0)
        End If
      End If
    End Sub

    ''' <summary>
    ''' The action is requested, and once the host returns, the slip is reloaded, listeners are told
    ''' it changed, and it is rebound through LoadBord.
    ''' </summary>
    Private Sub OpenCompositionBordereau()
      If _BordAtm IsNot Nothing Then
        OnBordereauAtmActionRequested(New BordereauAtmEventArgs(_BordAtm, UI.BordereauAtmAction.ShowDetailBordereau))
        _BordAtm.Reload()
        OnBordereauAtmUpdated(New BordereauAtmUpdatedEventArgs(_BordAtm, ActionRealiseSurObjet.Modification))
        LoadBord(_BordAtm)
      End If
    End Sub

    ''' <summary>
    ''' Same request, reload and rebind sequence as OpenCompositionBordereau, but asks for the
    ''' titres view.
    ''' </summary>
    Private Sub OpenCompositionTitres()
      If _BordAtm IsNot Nothing Then
        OnBordereauAtmActionRequested(New BordereauAtmEventArgs(_BordAtm, UI.BordereauAtmAction.ShowDetailTitres))
        _BordAtm.Reload()
        OnBordereauAtmUpdated(New BordereauAtmUpdatedEventArgs(_BordAtm, ActionRealiseSurObjet.Modification))
        LoadBord(_BordAtm)
      End If
    End Sub

#End Region

#Region "Gestionnaire d'évènements"

    Private Sub Btn_New_Click(sender As Object, e As EventArgs) Handles Btn_New.Click
      ' Both organisme and year are needed to build a new slip; otherwise the click does nothing.
      If (_Organisme IsNot Nothing) AndAlso (_Annee IsNot Nothing) Then
        ParentCursorSetHourglass()
        Dim bord = New BordereauAtm With {
          .AnneeComptable = _Annee,
          .CodeOrganisme = _Organisme.IdOrganisme
        }
        _BordAtm = bord
        dBindBordereauATM.DataSource = _BordAtm
        btnCompositionBord.Focus()
        ' The mode is set after binding so that MajCtl sees Create together with a non-Nothing
        ' slip.
        _Mode = ModeMajObjet.Create
        MajCtl()
        ParentCursorSetDefaut()
      End If
    End Sub

    Private Sub Btn_Effacer_Click(sender As Object, e As EventArgs) Handles Btn_Effacer.Click
      ParentCursorSetHourglass()
      Reset()
      ParentCursorSetDefaut()
    End Sub

    Private Sub Btn_Imprimer_Click(sender As Object, e As EventArgs) Handles Btn_Imprimer.Click
      If _BordAtm IsNot Nothing Then
        ' The keys "1" and "2" pair each label with the report model the print form offers.
        Dim typesEtat = New GallaTor.UI.Specialized.StringComboItemCollection
        typesEtat.Add(New GallaTor.UI.Specialized.StringComboItem("1", "Liste de pièces comptables (Bordereaux et titres)", Editions.Etats.ModeleBordereauAtm.BordereauxTitres))
        typesEtat.Add(New GallaTor.UI.Specialized.StringComboItem("2", "Liste de cheptels", Editions.Etats.ModeleBordereauAtm.Cheptels))

        ' Using disposes the print dialog once it is closed.
        Using frmEtat As New PrintEtatBordereauAtm(_BordAtm, "Facturation - Impression d'un bordereau de reversement A.T.M", typesEtat)
          frmEtat.ShowDialog(GallaTor.Winforms.Core.InitialFormPosition.CenterParent, Me.ParentForm)
        End Using
      End If
    End Sub


    ''' <summary>
    ''' If the save fails, the cursor and status are restored and the control stays in Create mode,
    ''' so the user can try again.
    ''' </summary>
    Private Sub Btn_Creer_Click(sender As Object, e As EventArgs) Handles Btn_Creer.Click
      If _BordAtm IsNot Nothing Then
        ParentCursorSetHourglass()
        Dim msg = "Enregristrement de la création du bordereau ATM {0} en cours ...".ToFormatInvariant(_BordAtm.LibelleNumeroBordereauAtmComplet)
        ParentStatusSetInfo(FormIcons.Disquette, msg)

        Dim success = _BordAtm.SaveToDatabase
        If Not success Then
          ParentCursorSetDefaut()
          ParentResetAllStatusInfo()
          Exit Sub
        End If
        _BordAtm.Reload()
        OnBordereauAtmUpdated(New BordereauAtmUpdatedEventArgs(_BordAtm, ActionRealiseSurObjet.Creation))
        ' LoadBord switches to Modify, and the composition view then opens at once for the newly
        ' created slip.
        LoadBord(_BordAtm)
        ParentCursorSetDefaut()
        ParentResetAllStatusInfo()
        OpenCompositionBordereau()
      End If
    End Sub

    ''' <summary>
    ''' Unlike validation, a successful modification clears the control through Reset instead of
    ''' keeping the slip loaded.
    ''' </summary>
    Private Sub Btn_Modifier_Click(sender As Object, e As EventArgs) Handles Btn_Modifier.Click
      If _BordAtm IsNot Nothing Then
        ParentCursorSetHourglass()
        ParentStatusSetInfo(FormIcons.Disquette, "Enregristrement de la modification du bordereau ATM {0} en cours ...".ToFormatInvariant(_BordAtm.LibelleNumeroBordereauAtmComplet))
        Dim success = _BordAtm.SaveToDatabase
        If Not success Then
          ParentCursorSetDefaut()
          ParentResetAllStatusInfo()
          Exit Sub
        End If
        _BordAtm.Reload()
        OnBordereauAtmUpdated(New BordereauAtmUpdatedEventArgs(_BordAtm, ActionRealiseSurObjet.Modification))
        Reset()
        ParentCursorSetDefaut()
        ParentResetAllStatusInfo()
      End If
    End Sub

    ''' <summary>
    ''' Runs only when MajCtl has shown this button, which happens in Modify mode with a slip
    ''' loaded.
    ''' </summary>
    Private Sub Btn_OterValidation_Click(sender As Object, e As EventArgs) Handles Btn_OterValidation.Click
      ParentCursorSetHourglass()
      ParentStatusSetInfo(FormIcons.Disquette, "Enregristrement de la suppression de la validation du bordereau ATM {0} en cours ...".ToFormatInvariant(_BordAtm.LibelleNumeroBordereauAtmComplet))
      ' The validation is removed in memory before saving, and the reload afterwards picks up the
      ' stored state for MajCtl.
      _BordAtm.OterValidationBordereauAtm()
      Dim success = _BordAtm.SaveToDatabase
      If Not success Then
        ParentCursorSetDefaut()
        ParentResetAllStatusInfo()
        Exit Sub
      End If
      _BordAtm.Reload()
      OnBordereauAtmUpdated(New BordereauAtmUpdatedEventArgs(_BordAtm, ActionRealiseSurObjet.Modification))
      MajCtl()
      ParentCursorSetDefaut()
      ParentResetAllStatusInfo()
    End Sub

    ''' <summary>
    ''' Mirrors Btn_OterValidation_Click but validates; this button is enabled only for an
    ''' unvalidated slip that has elements.
    ''' </summary>
    Private Sub Btn_Valider_Click(sender As Object, e As EventArgs) Handles Btn_Valider.Click
      ParentCursorSetHourglass()
      ParentStatusSetInfo(FormIcons.Disquette, "Enregristrement de la validation du bordereauATM {0} en cours ...".ToFormatInvariant(_BordAtm.LibelleNumeroBordereauAtmComplet))
      _BordAtm.ValiderBordereauAtm()
      Dim success = _BordAtm.SaveToDatabase
      If Not success Then
        ParentCursorSetDefaut()
        ParentResetAllStatusInfo()
        Exit Sub
      End If
      _BordAtm.Reload()
      OnBordereauAtmUpdated(New BordereauAtmUpdatedEventArgs(_BordAtm, ActionRealiseSurObjet.Modification))
      MajCtl()
      ParentCursorSetDefaut()
      ParentResetAllStatusInfo()
    End Sub

    ''' <summary>
    ''' Delete and SaveToDatabase must both succeed. If Delete fails, the slip stays loaded; if the
    ''' save fails, the control is reset anyway.
    ''' </summary>
    Private Sub Btn_Supprimer_Click(sender As Object, e As EventArgs) Handles Btn_Supprimer.Click
      If _BordAtm IsNot Nothing Then
        ParentCursorSetHourglass()
        ParentStatusSetInfo(FormIcons.Disquette, "Enregristrement de la suppression du bodereau ATM {0} en cours ...".ToFormatInvariant(_BordAtm.LibelleNumeroBordereauAtmComplet))
        Dim success = _BordAtm.Delete
        If Not success Then
          ParentCursorSetDefaut()
          ParentResetAllStatusInfo()
          Exit Sub
        End If
        success = _BordAtm.SaveToDatabase()
        If Not success Then
          ParentCursorSetDefaut()
          ParentResetAllStatusInfo()
          Reset()
          Exit Sub
        End If
        ' The event carries the slip object before Reset clears the field.
        OnBordereauAtmUpdated(New BordereauAtmUpdatedEventArgs(_BordAtm, ActionRealiseSurObjet.Suppression))

        Reset()
        ParentCursorSetDefaut()
        ParentResetAllStatusInfo()
      End If
    End Sub

    Private Sub btnCompositionBord_Click(sender As Object, e As EventArgs) Handles btnCompositionBord.Click
      OpenCompositionBordereau()
    End Sub

    Private Sub btnCompositionTitres_Click(sender As Object, e As EventArgs) Handles btnCompositionTitres.Click
      OpenCompositionTitres()
    End Sub


    ''' <summary>
    ''' With no slip loaded, the click only resets the control.
    ''' </summary>
    Private Sub Btn_Bilan_Click(sender As Object, e As EventArgs) Handles Btn_Bilan.Click
      If _BordAtm Is Nothing Then
        Reset()
        Exit Sub
      End If

      ParentCursorSetHourglass()
      Dim msg As String = "Chargement et ouverture du bilan du bordereau de reversement {0} en cours ...".ToFormatInvariant(_BordAtm.LibelleNumeroBordereauAtmComplet)
      ParentStatusSetInfo(FormIcons.Ouvrir, msg)
      OnBordereauAtmActionRequested(New BordereauAtmEventArgs(_BordAtm, UI.BordereauAtmAction.ShowBilan))
      If _BordAtm IsNot Nothing Then OnBordereauAtmUpdated(New BordereauAtmUpdatedEventArgs(_BordAtm, ActionRealiseSurObjet.Modification))
      ParentResetAllStatusInfo()
      ParentCursorSetDefaut()
    End Sub

#End Region

  End Class
End Namespace
