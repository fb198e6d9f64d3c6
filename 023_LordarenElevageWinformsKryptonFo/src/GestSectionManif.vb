' Manages the groups (Groupe) of an event chosen by year, and the sections inside each group, with
' a separate edit panel for each level. Choosing a year fills the event combo, choosing an event
' loads its groups into dBindListeRaces, and the current group loads its sections into
' dBindListeSections. Each panel has a mode in _ModeMajRace or _ModeMajSection: View hides the
' edit fields, Add binds a new object, and Modify binds a copy of the selected row, which replaces
' the list item only after it validates and saves. MajAffiche is the single refresh point: it sets
' the reorder buttons, then delegates to MajAfficheRace and MajAfficheSection, so each state
' change ends by calling it, often through ResetMajRace or ResetMajSection.
Imports GallaTor.Objets.Core
Imports GallaTor.UI.Specialized
Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.Elevage.Objets.ManifElevage
Imports Lordaren.Elevage.UI
Imports GallaTor.Objets
Imports GallaTor.Winforms.Core
Imports GallaTor.Winforms.Controls
Imports Lordaren.Elevage.Winforms.Krypton.Forms.Common
Imports ComponentFactory.Krypton.Toolkit

Public NotInheritable Class GestSectionManif
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

#Region " Variables privées "

    ''' <summary>
    ''' Groups of the selected event, the list behind dBindListeRaces; replaced on every event
    ''' change and rebuilt as a new sorted instance after each reorder, so a reference to it must
    ''' not be kept across those calls.
    ''' </summary>
    Private _ColRaces As GroupeCollection
    ''' <summary>
    ''' Edit state of the group panel; anything other than View means dBindRaceMaj holds a new or
    ''' copied Groupe instead of just the type.
    ''' </summary>
    Private _ModeMajRace As ModeMajObjet

    ''' <summary>
    ''' Sections of the current group, the list behind dBindListeSections; reloaded whenever the
    ''' current group changes.
    ''' </summary>
    Private _ColSections As SectionCollection
    ''' <summary>
    ''' Edit state of the section panel, read by MajAfficheSection and by btnAffecterBovins_Click to
    ''' decide whether a pending modification must be saved first.
    ''' </summary>
    Private _ModeMajSection As ModeMajObjet

#End Region

#Region " Instanciation "

    Public Sub New()
        Call MyBase.New()
        InitializeComponent()
    End Sub

#End Region

#Region " Abstract "

    ''' <summary>
    ''' Builds the lookup combos once, then puts both edit panels in View mode and refreshes the
    ''' buttons; no event is selected yet, so both New buttons end up disabled.
    ''' </summary>
    Private Sub For_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.ctlAnnee.FillAnnees(2006)

        Dim Liste1 As New StringComboItemCollection
        For Each oCat As CategorieBovinPresente In CategorieBovinPresenteCollection.Load(True)
            Call Liste1.Add(oCat.Code, oCat.Libelle, oCat)
        Next
        Call Me.cmbCategorie.Initialize(Liste1)

        Dim Liste2 As New StringComboItemCollection
        For Each oRace As Race In RaceCollection.Load(True)
            Call Liste2.Add(oRace.CodeRace, oRace.LibelleDetaille, oRace)
        Next
        Call Me.cmbRefRace.Initialize(Liste2)

        ' Sexe.NonDefini is shown as "[Tous]". It is the default for a new section.
        Dim ListeSexe As New SexeComboItemCollection
        With ListeSexe
            Call .Add(Sexe.NonDefini, "[Tous]")
            Call .Add(Sexe.Male, "Mâle")
            Call .Add(Sexe.Femelle, "Femelle")
        End With
        Call Me.cmbSexe.Initialize(ListeSexe)

        Call Me.ResetMajRace()
        Call Me.ResetMajSection()
        Call Me.MajAffiche()
    End Sub

#End Region

#Region " Gestion des races "

    ''' <summary>
    ''' Binding the type instead of an object empties the group edit fields while keeping their
    ''' bound properties; the mode returns to View and the whole form is refreshed.
    ''' </summary>
    Private Sub ResetMajRace()
        Me.dBindRaceMaj.DataSource = GetType(Groupe)
        _ModeMajRace = ModeMajObjet.View
        Call Me.MajAffiche()
    End Sub

    ''' <summary>
    ''' Shows or hides the group edit panel according to _ModeMajRace. It runs after the reorder
    ''' logic in MajAffiche, so in Add or Modify it forces Up and Down off while an edit is pending;
    ''' in View it leaves them as MajAffiche set them.
    ''' </summary>
    Private Sub MajAfficheRace()
        Dim Evt As Evenement = TryCast(Me.cmbManifestation.SelectedModel, Evenement)

        ' Pushes the values of the current edit object, or empty values, back into the bound
        ' controls before their visibility changes.
        Call Me.dBindRaceMaj.ResetBindings(False)

        If _ModeMajRace = ModeMajObjet.View Then
            Me.cmbRefRace.Visible = False
            Me.Txt_RaceLibelle.Visible = False
            Me.Btn_Ajouter_Race.Enabled = False
            Me.Btn_Modifier_Race.Enabled = False
            Me.Btn_Supprimer_Race.Enabled = False
            Me.Btn_Effacer_Race.Enabled = False
            ' A new group needs an event to attach to, so New stays disabled until one is
            ' selected.
            If Evt Is Nothing Then
                Me.Btn_New_Race.Enabled = False
            Else
                Me.Btn_New_Race.Enabled = True
                Me.Btn_New_Race.Focus()
            End If
        Else
            Me.Btn_Up_Race.Enabled = False
            Me.Btn_Down_Race.Enabled = False
            Me.Btn_New_Race.Enabled = False
            Me.Btn_Effacer_Race.Enabled = True
            If _ModeMajRace = ModeMajObjet.Add Then
                Me.Btn_Ajouter_Race.Enabled = True
                Me.Btn_Modifier_Race.Enabled = False
                Me.Btn_Supprimer_Race.Enabled = False
                ' The race can be chosen only when adding; in Modify the combo is locked so an
                ' existing group keeps its race.
                Me.cmbRefRace.ListeEnabled = True
            Else
                Dim Groupe As Groupe = TryCast(Me.dBindRaceMaj.Current, Groupe)
                Me.Btn_Ajouter_Race.Enabled = False
                Me.Btn_Modifier_Race.Enabled = True
                ' A group that is in use cannot be deleted.
                Me.Btn_Supprimer_Race.Enabled = (Groupe IsNot Nothing AndAlso Groupe.EstUtilise = False)
                Me.cmbRefRace.ListeEnabled = False
            End If
            Me.cmbRefRace.Visible = True
            Me.Txt_RaceLibelle.Visible = True
            If _ModeMajRace = ModeMajObjet.Add Then
                Call Me.cmbRefRace.Focus()
            Else
                Call Me.Txt_RaceLibelle.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same reset as ResetMajRace, applied to the section edit panel.
    ''' </summary>
    Private Sub ResetMajSection()
        Me.dBindSectionMaj.DataSource = GetType(Section)
        _ModeMajSection = ModeMajObjet.View
        Call Me.MajAffiche()
    End Sub

    ''' <summary>
    ''' Same pattern as MajAfficheRace for the section panel, keyed on the current group instead of
    ''' the event. When noFocus is True the panel is shown without moving focus to the description.
    ''' </summary>
    Private Sub MajAfficheSection(noFocus As Boolean)
        Dim Groupe As Groupe = TryCast(Me.dBindListeRaces.Current, Groupe)

        Call Me.dBindSectionMaj.ResetBindings(False)

        If _ModeMajSection = ModeMajObjet.View Then
            Me.Txt_Description.Visible = False
            Me.cmbCategorie.Visible = False
            Me.cmbSexe.Visible = False
            Me.txtNum_LactationMin.Visible = False
            Me.txtNum_LactationMax.Visible = False
            Me.txtNum_AgeMinimum.Visible = False
            Me.txtNum_AgeMaximum.Visible = False
            Me.Btn_Ajouter_Section.Enabled = False
            Me.Btn_Modifier_Section.Enabled = False
            Me.Btn_Supprimer_Section.Enabled = False
            Me.Btn_Effacer_Section.Enabled = False
            If Groupe Is Nothing Then
                Me.Btn_New_Section.Enabled = False
            Else
                Me.Btn_New_Section.Enabled = True
                Me.Btn_New_Section.Focus()
            End If
        Else
            Me.Txt_Description.Visible = True
            Me.cmbCategorie.Visible = True
            Me.cmbSexe.Visible = True
            Me.txtNum_LactationMin.Visible = True
            Me.txtNum_LactationMax.Visible = True
            Me.txtNum_AgeMinimum.Visible = True
            Me.txtNum_AgeMaximum.Visible = True

            Dim Section As Section = TryCast(Me.dBindSectionMaj.Current, Section)
            Me.Btn_Up_Section.Enabled = False
            Me.Btn_Down_Section.Enabled = False
            Me.Btn_New_Section.Enabled = False
            Me.Btn_Effacer_Section.Enabled = True

            If _ModeMajSection = ModeMajObjet.Add Then
                Me.Btn_Ajouter_Section.Enabled = True
                Me.Btn_Modifier_Section.Enabled = False
                Me.Btn_Supprimer_Section.Enabled = False
            Else
                Me.Btn_Ajouter_Section.Enabled = False
                Me.Btn_Modifier_Section.Enabled = True
                ' A section that is in use cannot be deleted.
                Me.Btn_Supprimer_Section.Enabled = (Section IsNot Nothing AndAlso Section.EstUtilise = False)
            End If

            ' Unlike the group panel, every section field stays editable in both Add and Modify.
            Me.cmbSexe.ListeEnabled = True
            Me.cmbCategorie.ListeEnabled = True
            Me.txtNum_LactationMin.TextEnabled = True
            Me.txtNum_LactationMax.TextEnabled = True
            Me.txtNum_AgeMinimum.TextEnabled = True
            Me.txtNum_AgeMaximum.TextEnabled = True

            If noFocus = False Then
                Call Me.Txt_Description.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' For each list, Up is enabled unless the current row is first, and Down unless it is last.
    ''' With 3 rows at position 2, Up is on and Down is off; with 0 or 1 row, both are off.
    ''' </summary>
    Private Sub MajAffiche()
        If Me.dBindListeRaces.Count <= 1 Then
            Me.Btn_Up_Race.Enabled = False
            Me.Btn_Down_Race.Enabled = False
        ElseIf dBindListeRaces.Position = 0 Then
            Me.Btn_Up_Race.Enabled = False
            Me.Btn_Down_Race.Enabled = True
        ElseIf dBindListeRaces.Position = Me.dBindListeRaces.Count - 1 Then
            Me.Btn_Up_Race.Enabled = True
            Me.Btn_Down_Race.Enabled = False
        Else
            Me.Btn_Up_Race.Enabled = True
            Me.Btn_Down_Race.Enabled = True
        End If

        If Me.dBindListeSections.Count <= 1 Then
            Me.Btn_Up_Section.Enabled = False
            Me.Btn_Down_Section.Enabled = False
        ElseIf dBindListeSections.Position = 0 Then
            Me.Btn_Up_Section.Enabled = False
            Me.Btn_Down_Section.Enabled = True
        ElseIf dBindListeSections.Position = Me.dBindListeSections.Count - 1 Then
            Me.Btn_Up_Section.Enabled = True
            Me.Btn_Down_Section.Enabled = False
        Else
            Me.Btn_Up_Section.Enabled = True
            Me.Btn_Down_Section.Enabled = True
        End If

        ' Assigning cattle needs a selected section.
        Me.btnAffecterBovins.Enabled = (Me.dBindListeSections.Current IsNot Nothing)

        ' Order matters: the panel refreshes run last and may disable the reorder buttons set
        ' above. The section panel runs after the group panel, so in View its focus call wins when
        ' a group is selected.
        Call Me.MajAfficheRace()
        Call Me.MajAfficheSection(False)
    End Sub

    ''' <summary>
    ''' The edited object is a copy, located in _ColSections by its GUID; on a successful save it is
    ''' reloaded and replaces the list item at that index. A failed validation, or a GUID not found,
    ''' leaves the panel in Modify; a failed save still returns to View and drops the changes.
    ''' </summary>
    Private Sub ModifierSection()
        Dim Section As Section = TryCast(Me.dBindSectionMaj.Current, Section)
        If Section Is Nothing = False Then
            If Section.Validate = True Then
                Dim idx As Integer = _ColSections.FindObjectIndexByGuid(Section.ObjectId)
                If idx <> -1 Then
                    If Section.SaveToDatabase = True Then
                        Call Section.Reload()
                        _ColSections(idx) = Section
                    End If
                    Call Me.ResetMajSection()
                End If
            End If
        End If
    End Sub

    Private Sub Btn_Fermer_Click(sender As Object, e As EventArgs) Handles Btn_Fermer.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Ordre is one past the current count, so the new group goes last (3 groups give Ordre 4). The
    ''' race defaults to Race.ToutesRaces until the user picks one.
    ''' </summary>
    Private Sub Btn_New_Race_Click(sender As Object, e As EventArgs) Handles Btn_New_Race.Click
        Dim Evt As Evenement = TryCast(Me.cmbManifestation.SelectedModel, Evenement)

        If Evt Is Nothing = False Then
            Dim Grp As New Groupe With {.CodeEvenement = Evt.IdEvenement, .Ordre = _ColRaces.Count + 1, .CodeRace = Race.ToutesRaces.CodeRace}
            Me.dBindRaceMaj.DataSource = Grp
            _ModeMajRace = ModeMajObjet.Add
            Call Me.MajAfficheRace()
        End If
    End Sub

    Private Sub Btn_Effacer_Race_Click(sender As Object, e As EventArgs) Handles Btn_Effacer_Race.Click
        Call Me.ResetMajRace()
    End Sub

    ''' <summary>
    ''' A failed validation keeps the panel in Add with the entered values. Once validation passes
    ''' the panel always resets, and the group joins _ColRaces only if the save succeeded, after a
    ''' Reload so it carries the stored values.
    ''' </summary>
    Private Sub Btn_Ajouter_Race_Click(sender As Object, e As EventArgs) Handles Btn_Ajouter_Race.Click
        Dim Groupe As Groupe = TryCast(Me.dBindRaceMaj.Current, Groupe)
        If Groupe Is Nothing = False Then
            If Groupe.Validate = True Then
                If Groupe.SaveToDatabase = True Then
                    Call Groupe.Reload()
                    Call _ColRaces.Add(Groupe)
                End If
                Call Me.ResetMajRace()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The bound object is the copy made on double-click, so the list row stays unchanged until the
    ''' save succeeds and the reloaded copy is put at the original item's index.
    ''' </summary>
    Private Sub Btn_Modifier_Race_Click(sender As Object, e As EventArgs) Handles Btn_Modifier_Race.Click
        Dim Groupe As Groupe = TryCast(Me.dBindRaceMaj.Current, Groupe)
        If Groupe Is Nothing = False Then
            If Groupe.Validate = True Then
                Dim idx As Integer = _ColRaces.FindObjectIndexByGuid(Groupe.ObjectId)
                If idx <> -1 Then
                    If Groupe.SaveToDatabase = True Then
                        Call Groupe.Reload()
                        _ColRaces(idx) = Groupe
                    End If
                    Call Me.ResetMajRace()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The DataState check confirms that Delete marked the group before saving; otherwise nothing
    ''' else happens and the panel stays open. The item leaves _ColRaces only when the save
    ''' succeeds, while Renumeroter runs in either case.
    ''' </summary>
    Private Sub Btn_Supprimer_Race_Click(sender As Object, e As EventArgs) Handles Btn_Supprimer_Race.Click
        Dim Groupe As Groupe = TryCast(Me.dBindRaceMaj.Current, Groupe)
        If Groupe Is Nothing = False Then
            Dim idx As Integer = _ColRaces.FindObjectIndexByGuid(Groupe.ObjectId)
            If idx <> -1 Then
                Call Groupe.Delete()
                If Groupe.DataState = DataState.Deleted Then
                    If Groupe.SaveToDatabase = True Then
                        Call _ColRaces.RemoveAt(idx)
                    End If
                    Call _ColRaces.Renumeroter()
                    Call Me.ResetMajRace()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Leaves edit mode first, moves the current group one place up, then rebuilds and rebinds
    ''' _ColRaces sorted by Ordre. The saved position minus one keeps the moved row selected, so
    ''' position 2 becomes 1; the button is off at position 0, so the result is never negative.
    ''' </summary>
    Private Sub Btn_Up_Race_Click(sender As Object, e As EventArgs) Handles Btn_Up_Race.Click
        Call Me.ResetMajRace()

        Dim idx As Integer = Me.dBindListeRaces.Position
        Dim Element As Groupe = TryCast(Me.dBindListeRaces.Current, Groupe)

        If Element IsNot Nothing Then
            Call _ColRaces.MoveItem(Element, CollectionItemMovingDirection.Up)
            _ColRaces = GroupeCollection.NewInstance(From ra As Groupe In _ColRaces Order By ra.Ordre)
            Me.dBindListeRaces.DataSource = _ColRaces

            Me.dBindListeRaces.ResetBindings(False)                      ' On actualise l'affichage
            Me.dBindListeRaces.Position = idx - 1                        ' On se repositionne
        End If
    End Sub

    ''' <summary>
    ''' Mirror of Btn_Up_Race_Click; the button is off on the last row, so idx + 1 stays within the
    ''' list.
    ''' </summary>
    Private Sub Btn_Down_Race_Click(sender As Object, e As EventArgs) Handles Btn_Down_Race.Click
        Call Me.ResetMajRace()

        Dim idx As Integer = Me.dBindListeRaces.Position
        Dim Element As Groupe = TryCast(Me.dBindListeRaces.Current, Groupe)

        If Element IsNot Nothing Then
            Call _ColRaces.MoveItem(Element, CollectionItemMovingDirection.Down)
            _ColRaces = GroupeCollection.NewInstance(From ra As Groupe In _ColRaces Order By ra.Ordre)
            Me.dBindListeRaces.DataSource = _ColRaces

            Me.dBindListeRaces.ResetBindings(False)                      ' On actualise l'affichage
            Me.dBindListeRaces.Position = idx + 1                        ' On se repositionne
        End If
    End Sub

    ''' <summary>
    ''' NumOrdre places the section last, and the sex and category default to the "all" values until
    ''' changed.
    ''' </summary>
    Private Sub Btn_New_Section_Click(sender As Object, e As EventArgs) Handles Btn_New_Section.Click
        Dim Groupe As Groupe = TryCast(Me.dBindListeRaces.Current, Groupe)

        If Groupe Is Nothing = False Then
            Dim Section As New Section With {.NumOrdre = _ColSections.Count + 1, .CodeGroupe = Groupe.IdGroupe, .Sexe = Sexe.NonDefini, .CodeCategorie = CategorieBovinPresente.ToutesCategories.Code}
            Me.dBindSectionMaj.DataSource = Section
            _ModeMajSection = ModeMajObjet.Add
            Call Me.MajAfficheSection(False)
        End If
    End Sub

    Private Sub Btn_Effacer_Section_Click(sender As Object, e As EventArgs) Handles Btn_Effacer_Section.Click
        Call Me.ResetMajSection()
    End Sub

    ''' <summary>
    ''' Same save pattern as Btn_Ajouter_Race_Click, applied to _ColSections.
    ''' </summary>
    Private Sub Btn_Ajouter_Section_Click(sender As Object, e As EventArgs) Handles Btn_Ajouter_Section.Click
        Dim Section As Section = TryCast(Me.dBindSectionMaj.Current, Section)
        If Section Is Nothing = False Then
            If Section.Validate = True Then
                If Section.SaveToDatabase = True Then
                    Call Section.Reload()
                    Call _ColSections.Add(Section)
                End If
                Call Me.ResetMajSection()
            End If
        End If
    End Sub

    Private Sub Btn_Modifier_Section_Click(sender As Object, e As EventArgs) Handles Btn_Modifier_Section.Click
        Call Me.ModifierSection()
    End Sub

    ''' <summary>
    ''' Same delete pattern as Btn_Supprimer_Race_Click, applied to _ColSections.
    ''' </summary>
    Private Sub Btn_Supprimer_Section_Click(sender As Object, e As EventArgs) Handles Btn_Supprimer_Section.Click
        Dim Section As Section = TryCast(Me.dBindSectionMaj.Current, Section)
        If Section Is Nothing = False Then
            Dim idx As Integer = _ColSections.FindObjectIndexByGuid(Section.ObjectId)
            If idx <> -1 Then
                Call Section.Delete()
                If Section.DataState = DataState.Deleted Then
                    If Section.SaveToDatabase = True Then
                        Call _ColSections.RemoveAt(idx)
                    End If
                    Call _ColSections.Renumeroter()
                    Call Me.ResetMajSection()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same as Btn_Up_Race_Click for sections, sorted by NumOrdre.
    ''' </summary>
    Private Sub Btn_Up_Section_Click(sender As Object, e As EventArgs) Handles Btn_Up_Section.Click
        Call Me.ResetMajSection()

        Dim idx As Integer = Me.dBindListeSections.Position
        Dim Element As Section = TryCast(Me.dBindListeSections.Current, Section)

        If Element IsNot Nothing Then
            Call _ColSections.MoveItem(Element, CollectionItemMovingDirection.Up)
            _ColSections = SectionCollection.NewInstance(From sec As Section In _ColSections Order By sec.NumOrdre)
            Me.dBindListeSections.DataSource = _ColSections

            Me.dBindListeSections.ResetBindings(False)                  ' On actualise l'affichage
            Me.dBindListeSections.Position = idx - 1                    ' On se repositionne
        End If
    End Sub

    ''' <summary>
    ''' Mirror of Btn_Up_Section_Click; the button is off on the last row, so idx + 1 stays within
    ''' the list.
    ''' </summary>
    Private Sub Btn_Down_Section_Click(sender As Object, e As EventArgs) Handles Btn_Down_Section.Click
        Call Me.ResetMajSection()

        Dim idx As Integer = Me.dBindListeSections.Position
        Dim Element As Section = TryCast(Me.dBindListeSections.Current, Section)

        If Element IsNot Nothing Then
            Call _ColSections.MoveItem(Element, CollectionItemMovingDirection.Down)
            _ColSections = SectionCollection.NewInstance(From sec As Section In _ColSections Order By sec.NumOrdre)
            Me.dBindListeSections.DataSource = _ColSections

            Me.dBindListeSections.ResetBindings(False)                  ' On actualise l'affichage
            Me.dBindListeSections.Position = idx + 1                    ' On se repositionne
        End If
    End Sub

    ''' <summary>
    ''' A pending modification is saved first, and the section is then read again from the list,
    ''' because ModifierSection puts a reloaded copy in place of the old item. After the dialog
    ''' closes, the group and the section are reloaded and their lists refreshed, so values changed
    ''' by the assignment appear.
    ''' </summary>
    Private Sub btnAffecterBovins_Click(sender As Object, e As EventArgs) Handles btnAffecterBovins.Click
        Dim sec As Section = TryCast(Me.dBindListeSections.Current, Section)
        If sec IsNot Nothing Then
            Me.Cursor = Cursors.WaitCursor
            If _ModeMajSection = ModeMajObjet.Modify Then
                Call Me.ModifierSection()
                sec = TryCast(Me.dBindListeSections.Current, Section)
            End If
            Using frm As New AffectationSection(sec)
                ' The wait cursor covers only the save and the dialog construction; it is restored
                ' before the modal dialog shows.
                Me.Cursor = Cursors.Default
                Call frm.ShowDialog(InitialFormPosition.CenteredOnParent, Me)
            End Using
            Dim Grp As Groupe = DirectCast(Me.dBindListeRaces.Current, Groupe)
            If Grp IsNot Nothing Then
                Call Grp.Reload()
                Call Me.dBindListeRaces.ResetBindings(False)
            End If
            If sec IsNot Nothing Then
                Call sec.Reload()
                Call Me.dBindListeSections.ResetBindings(False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' With no event, both lists are bound to their types and so become empty. Otherwise the groups
    ''' are loaded, and a Nothing result is replaced by an empty collection so Count and Add in the
    ''' group handlers have a list to work on.
    ''' </summary>
    Private Sub cmbManifestation_ValueChanged(sender As Object, e As EventArgs) Handles cmbManifestation.ValueChanged
        Dim evt As Evenement = TryCast(Me.cmbManifestation.SelectedModel, Evenement)

        If evt Is Nothing Then
            Me.dBindManifestation.DataSource = GetType(Evenement)
            Me.dBindListeRaces.DataSource = GetType(Groupe)
        Else
            Me.dBindManifestation.DataSource = evt

            _ColRaces = GroupeCollection.Load(evt)

            If _ColRaces Is Nothing Then
                _ColRaces = GroupeCollection.NewInstance
            End If
            Me.dBindListeRaces.DataSource = _ColRaces
        End If

        Call Me.MajAffiche()
    End Sub

    ''' <summary>
    ''' Any move in the group list cancels a pending group edit and reloads that group's sections;
    ''' the section list title is taken from the group's Titre.
    ''' </summary>
    Private Sub dBindListeRaces_CurrentChanged(sender As Object, e As EventArgs) Handles dBindListeRaces.CurrentChanged
        Dim Groupe As Groupe = TryCast(Me.dBindListeRaces.Current, Groupe)

        Call Me.ResetMajRace()

        If Groupe Is Nothing Then
            Me.dBindListeSections.DataSource = GetType(Section)
            Me.Lbl_Tit_Sections.Text = "Liste des sections"
        Else
            _ColSections = SectionCollection.Load(Groupe, False)
            If _ColSections Is Nothing Then
                _ColSections = SectionCollection.NewInstance
            End If
            Me.dBindListeSections.DataSource = _ColSections
            Me.Lbl_Tit_Sections.Text = Groupe.Titre + " - Liste des sections"
        End If

        Call Me.MajAffiche()
    End Sub

    ''' <summary>
    ''' Changing the current section cancels any pending section edit, so Modify always refers to
    ''' the current row.
    ''' </summary>
    Private Sub dBindListeSections_CurrentChanged(sender As Object, e As EventArgs) Handles dBindListeSections.CurrentChanged
        Call Me.ResetMajSection()
        Call Me.MajAffiche()
    End Sub

    ''' <summary>
    ''' Any pending edit in either panel is discarded before the clicked group is edited. The panel
    ''' is bound to a copy, so changes stay out of the list until Btn_Modifier_Race_Click saves
    ''' them, and Effacer simply drops the copy.
    ''' </summary>
    Private Sub dGridRaces_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dGridRaces.CellDoubleClick
        If _ModeMajRace <> ModeMajObjet.View Then
            Call Me.ResetMajRace()
        End If
        If _ModeMajSection <> ModeMajObjet.View Then
            Call Me.ResetMajSection()
        End If
        Dim Groupe As Groupe = TryCast(Me.dBindListeRaces.Current, Groupe)
        If Groupe Is Nothing = False Then
            _ModeMajRace = ModeMajObjet.Modify
            Me.dBindRaceMaj.DataSource = Groupe.Copy
            Call Me.MajAfficheRace()
        End If
    End Sub

    ''' <summary>
    ''' Same as dGridRaces_CellDoubleClick, applied to the clicked section.
    ''' </summary>
    Private Sub dGridSections_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dGridSections.CellDoubleClick
        If _ModeMajRace <> ModeMajObjet.View Then
            Call Me.ResetMajRace()
        End If
        If _ModeMajSection <> ModeMajObjet.View Then
            Call Me.ResetMajSection()
        End If
        Dim Section As Section = TryCast(Me.dBindListeSections.Current, Section)
        If Section Is Nothing = False Then
            _ModeMajSection = ModeMajObjet.Modify
            Me.dBindSectionMaj.DataSource = Section.Copy
            Call Me.MajAfficheSection(False)
        End If
    End Sub

    ''' <summary>
    ''' Selecting all the text on entry lets typing replace the whole value.
    ''' </summary>
    Private Sub Txt_Enter(sender As Object, e As EventArgs) Handles Txt_Description.Enter, Txt_RaceLibelle.Enter
        Dim txt As KryptonTextBox = TryCast(sender, KryptonTextBox)
        If txt Is Nothing = False Then
            Call txt.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Moves to the next control once the text reaches MaxLength; with a MaxLength of 30, the 30th
    ''' typed character sends TAB. The Focused check stops this when the text is changed by binding
    ''' refreshes instead of typing.
    ''' </summary>
    Private Sub Txt_TextChanged(sender As Object, e As EventArgs) Handles Txt_Description.TextChanged, Txt_RaceLibelle.TextChanged
        Dim txt As KryptonTextBox = TryCast(sender, KryptonTextBox)
        If Not txt Is Nothing Then
            If txt.Text.Length >= txt.MaxLength And txt.Focused Then
                Call SendKeys.Send("{TAB}")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Refills the event combo for the chosen year, or clears it when there is no year, then
    ''' refreshes the buttons for the new state.
    ''' </summary>
    Private Sub ctlAnnee_AnneeChanged(sender As Object, e As EventArgs) Handles ctlAnnee.AnneeChanged
        If Me.ctlAnnee.Annee Is Nothing Then
            Call Me.cmbManifestation.Clear()
        Else
            Dim Liste As New IntegerComboItemCollection
            For Each oEvt As Evenement In EvenementCollection.Load(Me.ctlAnnee.Annee)
                Call Liste.Add(oEvt.IdEvenement, oEvt.Titre, oEvt)
            Next
            Call Me.cmbManifestation.Initialize(Liste)
        End If
        Call Me.MajAffiche()
    End Sub

#End Region

End Class
