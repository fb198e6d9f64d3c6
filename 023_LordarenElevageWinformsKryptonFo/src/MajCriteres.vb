''' <summary>
''' Screen that edits the entry criteria of one show (its <c>Criteres</c>), opened from the list of
''' shows. A criterion is created, changed or deleted in the panel under the list, and each change is
''' saved at once, as the other screens of the shows do.
''' </summary>
Public NotInheritable Class MajCriteres
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

    ''' <summary>
    ''' The show whose Criteres collection is edited. The list grid is bound straight to that
    ''' collection, so the Add, replace and RemoveAt calls below update both the show and the grid.
    ''' </summary>
    Private ReadOnly _Evenement As Objets.ManifElevage.Evenement
    ''' <summary>
    ''' Mode of the entry panel: View when nothing is being edited, Add for a new criterion, Modify
    ''' for a copy of a listed one. MajAffiche reads it to show the panel and enable the buttons.
    ''' </summary>
    Private _ModeMajCritere As GallaTor.Objets.Core.ModeMajObjet

    Public Sub New(ByVal evt As Objets.ManifElevage.Evenement)
        MyBase.New()
        InitializeComponent()
        _Evenement = evt
    End Sub

    Private Sub For_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Me.BanniereTexte = _Evenement.Titre

        Dim races As New GallaTor.UI.Specialized.StringComboItemCollection
        For Each oRace As Objets.Belterex.Race In Objets.Belterex.RaceCollection.Load(True)
            races.Add(oRace.CodeRace, oRace.LibelleDetaille, oRace)
        Next
        cmbRace.Initialize(races)

        Dim categories As New GallaTor.UI.Specialized.StringComboItemCollection
        For Each oCat As Objets.ManifElevage.CategorieBovinPresente In Objets.ManifElevage.CategorieBovinPresenteCollection.Load(True)
            categories.Add(oCat.Code, oCat.Libelle, oCat)
        Next
        cmbCategorie.Initialize(categories)

        ' The criteria list is bound before ResetMajCritere runs, so the count put in the status
        ' bar already counts this show's criteria.
        dBindListeCriteres.DataSource = _Evenement.Criteres
        ResetMajCritere()
    End Sub

    Private Sub ResetMajCritere()
        ' Binding to the type rather than to an instance keeps the entry controls bound with no
        ' current object. Current is then Nothing, so the add, modify and delete handlers do
        ' nothing until a criterion is loaded.
        dBindCritereMaj.DataSource = GetType(Objets.ManifElevage.CritereParticipation)
        _ModeMajCritere = GallaTor.Objets.Core.ModeMajObjet.View
        MajAffiche()
    End Sub

    ''' <summary>
    ''' The entry panel shows only while a criterion is created or changed; delete is offered only
    ''' for a criterion already saved.
    ''' </summary>
    Private Sub MajAffiche()
        ' False refreshes the values shown in the entry controls and leaves the binding metadata
        ' as it is.
        dBindCritereMaj.ResetBindings(False)
        Dim enSaisie As Boolean = (_ModeMajCritere <> GallaTor.Objets.Core.ModeMajObjet.View)

        grpSaisie.Visible = enSaisie
        btnNewCritere.Enabled = Not enSaisie
        btnEffacerCritere.Enabled = enSaisie
        btnAddCritere.Enabled = (_ModeMajCritere = GallaTor.Objets.Core.ModeMajObjet.Add)
        btnModifCritere.Enabled = (_ModeMajCritere = GallaTor.Objets.Core.ModeMajObjet.Modify)
        btnSupprCritere.Enabled = (_ModeMajCritere = GallaTor.Objets.Core.ModeMajObjet.Modify)
        Me.CompteElements()
    End Sub

    Protected Overrides Sub OnCompteElements(ByVal e As EventArgs)
        MyBase.OnCompteElements(e)
        ' The count is that of the list binding, so it follows each add or removal made through
        ' the handlers below.
        Me.StatusSetInfo(GallaTor.UI.Core.FormIcons.Information, "Nb critères : {0}", dBindListeCriteres.Count)
    End Sub

    Private Sub btnNewCritere_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNewCritere.Click
        ' A new criterion starts on every race and every category: no condition until one is entered.
        dBindCritereMaj.DataSource = New Objets.ManifElevage.CritereParticipation With {
            .CodeEvenement = _Evenement.IdEvenement,
            .CodeRace = Objets.Belterex.Race.ToutesRaces.CodeRace,
            .CodeCategorie = Objets.ManifElevage.CategorieBovinPresente.ToutesCategories.Code}
        _ModeMajCritere = GallaTor.Objets.Core.ModeMajObjet.Add
        MajAffiche()
    End Sub

    Private Sub btnEffacerCritere_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnEffacerCritere.Click
        ResetMajCritere()
    End Sub

    Private Sub btnAddCritere_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAddCritere.Click
        Dim crit As Objets.ManifElevage.CritereParticipation = TryCast(dBindCritereMaj.Current, Objets.ManifElevage.CritereParticipation)
        ' When Validate fails, the panel stays open in Add mode with the entry unchanged, so it
        ' can be corrected.
        If crit IsNot Nothing AndAlso crit.Validate Then
            If crit.SaveToDatabase Then
                crit.Reload()
                _Evenement.Criteres.Add(crit)
            End If
            ' This runs even when SaveToDatabase returns False. The criterion is then not added to
            ' the list, but the entry is still cleared.
            ResetMajCritere()
        End If
    End Sub

    Private Sub btnModifCritere_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnModifCritere.Click
        Dim crit As Objets.ManifElevage.CritereParticipation = TryCast(dBindCritereMaj.Current, Objets.ManifElevage.CritereParticipation)
        If crit IsNot Nothing AndAlso crit.Validate Then
            ' The panel holds a copy made on double-click, so the copy is matched to its list
            ' entry by ObjectId. When no entry has that id (-1), nothing is saved and the panel
            ' stays open.
            Dim idx As Integer = _Evenement.Criteres.FindObjectIndexByGuid(crit.ObjectId)
            If idx <> -1 Then
                If crit.SaveToDatabase Then
                    crit.Reload()
                    ' The saved copy takes the place of the listed original, which was never
                    ' changed while the copy was edited.
                    _Evenement.Criteres(idx) = crit
                End If
                ResetMajCritere()
            End If
        End If
    End Sub

    Private Sub btnSupprCritere_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSupprCritere.Click
        Dim crit As Objets.ManifElevage.CritereParticipation = TryCast(dBindCritereMaj.Current, Objets.ManifElevage.CritereParticipation)
        If crit IsNot Nothing Then
            Dim idx As Integer = _Evenement.Criteres.FindObjectIndexByGuid(crit.ObjectId)
            If idx <> -1 Then
                ' Delete is expected to mark the object Deleted. If the state is anything else,
                ' nothing is saved and the panel stays open.
                crit.Delete()
                If crit.DataState = GallaTor.Objets.Core.DataState.Deleted Then
                    If crit.SaveToDatabase Then
                        ' The entry leaves the list only after the deletion is saved. A failed
                        ' save keeps it listed, though the panel is still reset.
                        _Evenement.Criteres.RemoveAt(idx)
                    End If
                    ResetMajCritere()
                End If
            End If
        End If
    End Sub

    ''' <summary>The criterion double-clicked is changed on a copy, put back in the list once saved.</summary>
    Private Sub dGridCriteres_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles dGridCriteres.CellDoubleClick
        Dim crit As Objets.ManifElevage.CritereParticipation = TryCast(dBindListeCriteres.Current, Objets.ManifElevage.CritereParticipation)
        If crit IsNot Nothing Then
            ' Editing a copy leaves the listed criterion untouched until it is saved, so
            ' btnEffacerCritere discards changes just by rebinding.
            dBindCritereMaj.DataSource = crit.Copy
            _ModeMajCritere = GallaTor.Objets.Core.ModeMajObjet.Modify
            MajAffiche()
        End If
    End Sub

    Private Sub Btn_Fermer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_Fermer.Click
        Me.Close()
    End Sub

End Class
