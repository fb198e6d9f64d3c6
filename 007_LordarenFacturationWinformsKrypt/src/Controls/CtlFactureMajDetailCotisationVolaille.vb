' A WinForms user control that edits one DetailCotisationVolaille and reports each outcome through
' the DetailCotisationVolailleUpdated event. A caller either loads an existing detail, which is
' bound in modification mode, or the user starts a new one with the new button, which needs
' CodeCotisation and CampagneCotisation set first. After every change of detail or mode, MajCtl
' recomputes which fields and buttons are enabled from the current detail, the mode and the
' Disabled flag. The add, modify and delete buttons first derive the category, then validate or
' delete, raise the event and reset the control.
Imports GallaTor.UI.Specialized

Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Objets.DictionarySpecialized

Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports GallaTor.UI.Core

Namespace Controls
Public NotInheritable Class CtlFactureMajDetailCotisationVolaille
    Inherits GallaTor.Winforms.Krypton.Controls.KryptonUserControl

    Public Event DetailCotisationVolailleUpdated As EventHandler(Of DetailCotisationVolailleUpdatedEventArgs)
    Private Sub OnDetailCotisationVolailleUpdated(ByVal e As DetailCotisationVolailleUpdatedEventArgs)
        RaiseEvent DetailCotisationVolailleUpdated(Me, e)
    End Sub

    Private _Detail As DetailCotisationVolaille
    ''' <summary>
    ''' Aucun means nothing is being edited, Ajout means a new unsaved detail and Modif means a
    ''' loaded detail; MajCtl chooses the enabled buttons from this value.
    ''' </summary>
    Private _Mode As ModeMajObjet

    Public Property Disabled As Boolean

    Public Property CodeCotisation As Integer

    Public Property CampagneCotisation As Annee

    Public Sub New()
        InitializeComponent()
        _Mode = ModeMajObjet.Aucun
    End Sub

    ''' <summary>
    ''' The binding source is pointed at the type rather than at an instance, so the bound fields
    ''' stay wired with no current item while the detail and mode are cleared.
    ''' </summary>
    Public Sub Reset()
        dBindMajDetailVolaille.DataSource = GetType(DetailCotisationVolaille)

        _Detail = Nothing
        _Mode = ModeMajObjet.Aucun

        MajCtl()
    End Sub

    ''' <summary>
    ''' A null detail throws, and any other load failure resets the control so that no half-loaded
    ''' state remains.
    ''' </summary>
    Public Function LoadDetailCotisationVolaille(ByVal detail As DetailCotisationVolaille) As Boolean
        If detail Is Nothing Then Throw New ArgumentNullException("detail")

        If InternalLoadDetailCotisationVolaille(detail) Then
            Return True
        Else
            Reset()
            Return False
        End If
    End Function

    Private Function InternalLoadDetailCotisationVolaille(ByVal detail As DetailCotisationVolaille) As Boolean
        ' The control edits and binds the result of Copy; if Copy returns Nothing, the load fails.
        _Detail = detail.Copy

        If _Detail Is Nothing Then Return False

        LoadCombos()

        dBindMajDetailVolaille.DataSource = _Detail

        _Mode = ModeMajObjet.Modif

        MajCtl()

        Return True
    End Function

    ''' <summary>
    ''' Fills the type combo with every value of a fresh EspeceAtmVolailleDictionary instance and
    ''' always returns True.
    ''' </summary>
    Private Function LoadCombos() As Boolean
        Dim listeItems As New RefDiversComboItemCollection

        For Each item As RefFacturationDivers In EspeceAtmVolailleDictionary.NewInstance().Values
            listeItems.Add(item)
        Next

        Me.cmbTypeVolaille.Initialize(listeItems)

        Return True
    End Function

    Private Sub MajCtl()
        ' Restricts both date pickers to the campaign's first and last day; when no campaign is
        ' set, the earlier limits stay in place.
        If CampagneCotisation IsNot Nothing Then
            Me.lblDtDebutVolaille.MinDate = CampagneCotisation.PremierJour
            Me.lblDtFinVolaille.MinDate = CampagneCotisation.PremierJour
            Me.lblDtDebutVolaille.MaxDate = CampagneCotisation.DernierJour
            Me.lblDtFinVolaille.MaxDate = CampagneCotisation.DernierJour
        End If

        ' With nothing to edit, only the new button can be enabled, and only when the control is
        ' not Disabled.
        If _Detail Is Nothing Or _Mode = ModeMajObjet.Aucun Then
            btnAjouterDetail.Enabled = False
            btnModifierDetail.Enabled = False
            btnSupprimerDetail.Enabled = False
            btnNewDetail.Enabled = Not Me.Disabled
            btnEffacerDetail.Enabled = False

            cmbTypeVolaille.ListeEnabled = False
            lblDtDebutVolaille.DateEnabled = False
            lblDtFinVolaille.DateEnabled = False
            lblQuantiteVolaille.TextEnabled = False
            Lbl_IDArticle_Tit.Visible = False
            lblIdDetail.Visible = False
        Else
            ' The ID labels are shown only for a detail with a positive ID; at 0 they keep the
            ' hidden state that Reset left.
            If _Detail.IdDetailCotisationVolaille > 0 Then
                Lbl_IDArticle_Tit.Visible = True
                lblIdDetail.Visible = True
            End If

            cmbTypeVolaille.ListeEnabled = Not Me.Disabled
            lblDtDebutVolaille.DateEnabled = Not Me.Disabled
            lblDtFinVolaille.DateEnabled = Not Me.Disabled
            lblQuantiteVolaille.TextEnabled = Not Me.Disabled

            ' The clear button stays enabled even when the control is Disabled, so an edit can
            ' always be abandoned.
            btnEffacerDetail.Enabled = True
            btnNewDetail.Enabled = False

            ' Ajout allows only adding; Modif allows modifying or deleting.
            If _Mode = ModeMajObjet.Ajout Then
                btnAjouterDetail.Enabled = Not Me.Disabled
                btnModifierDetail.Enabled = False
                btnSupprimerDetail.Enabled = False
            Else
                btnAjouterDetail.Enabled = False
                btnModifierDetail.Enabled = Not Me.Disabled
                btnSupprimerDetail.Enabled = Not Me.Disabled
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets the category code only when exactly one category matches the period and type; zero
    ''' matches, two matches or a Nothing collection all give 0.
    ''' </summary>
    Private Sub MajCategorie()
        If _Detail IsNot Nothing Then
            Dim collFiltre As CategorieAtmVolailleCollection = CategorieAtmVolailleCollection.Load(_Detail.DateDebutPeriode, _Detail.DateFinPeriode, _Detail.CodeTypeVolaille)

            _Detail.CodeCategorieAtmVolaille = If(collFiltre IsNot Nothing AndAlso collFiltre.Count = 1, collFiltre(0).IdCategorieAtmVolaille, 0)
        End If
    End Sub

    Private Sub btnAjouterDetail_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAjouterDetail.Click
        If _Detail IsNot Nothing Then
            MajCategorie()

            ' When validation fails, the handler exits before Reset, so the detail stays on screen
            ' for correction.
            If Not _Detail.Validate Then Exit Sub

            OnDetailCotisationVolailleUpdated(New DetailCotisationVolailleUpdatedEventArgs(_Detail, ActionRealiseSurObjet.Ajout))
        End If
        Reset()
    End Sub

    Private Sub btnModifierDetail_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnModifierDetail.Click
        If _Detail IsNot Nothing Then
            MajCategorie()

            If Not _Detail.Validate Then Exit Sub

            OnDetailCotisationVolailleUpdated(New DetailCotisationVolailleUpdatedEventArgs(_Detail, ActionRealiseSurObjet.Modification))
        End If
        Reset()
    End Sub

    Private Sub btnSupprimerDetail_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSupprimerDetail.Click
        If _Detail IsNot Nothing Then
            MajCategorie()

            ' Delete runs on the detail itself before the event is raised, and a failed delete
            ' leaves the control unchanged.
            If Not _Detail.Delete() Then Exit Sub

            OnDetailCotisationVolailleUpdated(New DetailCotisationVolailleUpdatedEventArgs(_Detail, ActionRealiseSurObjet.Suppression))
        End If
        Reset()
    End Sub

    Private Sub btnNewDetail_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNewDetail.Click
        ' Without a nonzero contribution code and a campaign, the click does nothing.
        If CodeCotisation = 0 Then Exit Sub
        If CampagneCotisation Is Nothing Then Exit Sub

        LoadCombos()

        ' By default the new detail's period covers the whole campaign.
        Dim detail As New DetailCotisationVolaille With
            {
                .CodeCotisation = CodeCotisation,
                .DateDebutPeriode = CampagneCotisation.PremierJour,
                .DateFinPeriode = CampagneCotisation.DernierJour
            }

        _Detail = detail
        dBindMajDetailVolaille.DataSource = _Detail

        cmbTypeVolaille.SelectFirstItem()

        lblQuantiteVolaille.Focus()

        _Mode = ModeMajObjet.Ajout

        MajCtl()
    End Sub

    Private Sub Btn_EffacerArticle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEffacerDetail.Click
        Reset()
    End Sub
End Class
End Namespace
