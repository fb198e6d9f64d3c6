' Provides a dialog for creating or editing an element that is either a title or a file. The
' caller builds the form with an admin flag and then calls LoadElement, which keeps the object
' returned by elem.Copy, adapts the layout to the element type and binds it. Its tables are edited
' through MajTable dialogs, whose TableUpdated event merges each result into the element's Tables
' list and refreshes the bindings and the count. Validating saves the element and raises
' ElementUpdated with Creation or Modification. Cancelling offers to save pending edits; otherwise
' it reloads the element and raises a cancellation notification.
Imports Lordaren.Elevage.Objets.MajIC
Imports GallaTor.UI.Core
Imports GallaTor.UI.Specialized
Imports GallaTor.Objets.Core
Imports GallaTor.Winforms.Core
Imports GallaTor.Winforms.Krypton.Forms
Imports GallaTor.Common
Imports GallaTor.Extensions

Namespace Forms.MajIC
Public NotInheritable Class MajElement
    Inherits BaseForm
    ''' <summary>
    ''' Fixed at construction. MajBoutons uses it to enable every editing control, and
    ''' Form_Activated uses it to choose focus.
    ''' </summary>
    Private ReadOnly _ModeAdmin As Boolean
    Private _ModeMaj As ModeMajObjet
    ''' <summary>
    ''' Stays Nothing until LoadElement runs. btnCancel_Click reads it without a Nothing check, so
    ''' LoadElement must be called before the form is shown.
    ''' </summary>
    Private _Element As Element

    Public Sub New(modeAdmin As Boolean)
        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Initialisations spéciales
        Dim oLstCombo As New TypePanelComboItemCollection
        ' Each item pairs a TypePanel value with the label shown in cmbTypeElt.
        oLstCombo.Add(TypePanel.Titre, "Titre")
        oLstCombo.Add(TypePanel.Fichier, "Fichier")
        cmbTypeElt.Initialize(oLstCombo)
        _ModeAdmin = modeAdmin
    End Sub

    ''' <summary>
    ''' Call this once per form. The title branch shrinks the form and moves the buttons by
    ''' Pan_SQL.Height, so a second call would shift them again.
    ''' </summary>
    Public Sub LoadElement(elem As Element, mode As ModeMajObjet)
        If elem Is Nothing Then Throw New ArgumentNullException("elem")

        _Element = elem.Copy
        _ModeMaj = mode
        ' Si c'est un fichier, on charge les infos SQL
        If elem.TypePanel = TypePanel.Fichier Then
            LoadComboProcedureStockee()
        End If

        If _Element.TypePanel = TypePanel.Fichier Then
            ' Files allow 7 characters in the title field and titles allow 15.
            txtTitre.MaxLength = 7
            Me.Text = "Propriétés de l'élément <{0}>".ToFormatInvariant(_Element.Titre)
            If _ModeMaj = ModeMajObjet.Creation Then
                MessageLogger.Logger(LogMode.Debug, "Ouverture d'un nouvel élément")
                Me.BanniereTitre = "Création d'un nouvel élément"
                Me.BanniereTexte = "Remplissez les caractéristiques de ce nouvel élément et terminez par le bouton Valider."
            Else
                MessageLogger.Logger(LogMode.Debug, "Ouverture de l'élément '{0} ({1})".ToFormatInvariant(_Element.Titre, _Element.IdElement))
                Me.BanniereTitre = "Modification d'un élément"
                Me.BanniereTexte = "Modifiez les caractéristiques de cet élément et terminez par le bouton Valider."
            End If
        Else
            txtTitre.MaxLength = 15
            txtDescription.Visible = False
            Pan_SQL.Visible = False
            ' The buttons and the form move up by the height of the hidden panel. For example,
            ' with a 200-pixel Pan_SQL, a 600-pixel form becomes 400 pixels.
            btnValider.Top -= Pan_SQL.Height
            btnCancel.Top -= Pan_SQL.Height
            Me.Height -= Pan_SQL.Height
            Me.Text = "Propriétés du titre <{0}>".ToFormatInvariant(_Element.Titre)
            If _ModeMaj = ModeMajObjet.Creation Then
                MessageLogger.Logger(LogMode.Debug, "Ouverture d'un nouveau titre")
                Me.BanniereTitre = "Création d'un nouveau titre"
                Me.BanniereTexte = "Remplissez les caractéristiques de ce nouveau titre et terminez par le bouton Valider."
            Else
                MessageLogger.Logger(LogMode.Debug, "Ouverture du titre '{0} ({1})".ToFormatInvariant(_Element.Titre, _Element.IdElement))
                Me.BanniereTitre = "Modification d'un titre"
                Me.BanniereTexte = "Modifiez les caractéristiques de ce titre et terminez par le bouton Valider."
            End If
        End If

        ' The binding is set after the layout and caption are prepared, and the bound controls
        ' then show the element's fields.
        dBindElement.DataSource = _Element

        ' Editability depends on both _Element and _ModeAdmin, so it is computed only after both
        ' are set.
        MajBoutons()
    End Sub

    Private Sub LoadComboProcedureStockee()
        Dim oLstPrdBef As New StringComboItemCollection
        Dim oLstPrdAft As New StringComboItemCollection

        ' Liste des procédures stockées à appeler
        For Each sp As StoredProcs In StoredProcsCollection.LoadProcsGlobalBefore()
            ' Each item is keyed by ProcedureName and labelled with Name, so the combo holds the
            ' procedure name while the user sees the label.
            oLstPrdBef.Add(sp.ProcedureName, sp.Name)
        Next

        For Each sp As StoredProcs In StoredProcsCollection.LoadProcsGlobalAfter()
            oLstPrdAft.Add(sp.ProcedureName, sp.Name)
        Next

        cmbSPGLBE.Initialize(oLstPrdBef)
        cmbSPGLAF.Initialize(oLstPrdAft)

        ' Mode de rechargement
        Dim oLstMODREC As New ModeRechargementComboItemCollection
        ' The two choices offered are a single transaction or non-transactional batches.
        oLstMODREC.Add(ModeRechargement.Transactionnel, "Par transaction (petites tables)")
        oLstMODREC.Add(ModeRechargement.ParLotNonTransactionnel, "Par lot non transactionnel (grosses tables)")
        cmbMODREC.Initialize(oLstMODREC)
    End Sub

    ''' <summary>
    ''' Recomputes which controls are enabled or visible. It runs after loading and again whenever
    ''' the current table in dBindTables changes.
    ''' </summary>
    Private Sub MajBoutons()
        If _Element IsNot Nothing Then
            txtDescription.TextEnabled = _ModeAdmin
            txtTitre.TextEnabled = _ModeAdmin

            btnValider.Enabled = _ModeAdmin
            btnNewTable.Enabled = _ModeAdmin

            cmbSPGLBE.ListeEnabled = _ModeAdmin
            cmbSPGLAF.ListeEnabled = _ModeAdmin
            cmbMODREC.ListeEnabled = _ModeAdmin

            btnNewTable.Visible = _Element.TypePanel = TypePanel.Fichier
            btnModTable.Visible = _Element.TypePanel = TypePanel.Fichier

            ' In admin mode, modifying or deleting a table requires exactly one selected grid row.
            ' Outside admin mode, both buttons stay disabled.
            If _Element.TypePanel <> TypePanel.Titre Then
                If _ModeAdmin Then
                    btnModTable.Enabled = dGridTables.SelectedRows.Count = 1
                    btnSupprTable.Enabled = dGridTables.SelectedRows.Count = 1
                Else
                    btnModTable.Enabled = _ModeAdmin
                    btnSupprTable.Enabled = _ModeAdmin
                End If

                CompteTables()
            End If
        End If
    End Sub

    Private Sub CompteTables()
        ' Shows the number of rows in the table binding, for example "Nb : 3".
        hgrTables.ValuesPrimary.Description = "Nb : {0}".ToFormatInvariant(dBindTables.Count)
    End Sub

    ''' <summary>
    ''' Edits the table currently selected in the binding. The handler stays attached only while the
    ''' modal dialog is open, so its result is merged into _Element.Tables before control returns
    ''' here.
    ''' </summary>
    Private Sub OpenTableForModification()
        Dim oTable As Table = TryCast(dBindTables.Current, Table)

        If oTable IsNot Nothing Then
            Dim oFrm As New MajTable(_ModeAdmin)
            AddHandler oFrm.TableUpdated, AddressOf fMajTable_TableUpdated
            oFrm.LoadTable(oTable, ModeMajObjet.Modification)
            oFrm.ShowDialog(InitialFormPosition.CenterParent, Me)
            oFrm.Dispose()
            RemoveHandler oFrm.TableUpdated, AddressOf fMajTable_TableUpdated
        End If
    End Sub

#Region "Handlers Form"
    Private Sub Form_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' Outside admin mode Valider is disabled, so focus goes to the only useful button.
        If Not _ModeAdmin Then btnCancel.Focus()
    End Sub

    Private Sub btnValider_Click(sender As Object, e As EventArgs) Handles btnValider.Click
        If _Element IsNot Nothing Then
            ' Save Object
            If _Element.Validate AndAlso _Element.SaveToDatabase Then
                If _ModeMaj = ModeMajObjet.Creation Then
                    OnElementUpdated(New ElementUpdatedEventArgs(_Element, ActionRealiseSurObjet.Creation))
                Else
                    OnElementUpdated(New ElementUpdatedEventArgs(_Element, ActionRealiseSurObjet.Modification))
                End If
                Me.Close()
            End If
        End If
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' When the user answers Yes, saving goes through btnValider_Click. If that save fails, the
        ' form stays open with the edits intact and nothing is reloaded.
        If _Element.IsDirty Then
            Dim rep As UserMessageResponse
            rep = UserMessage.MessageQuestion(MessageQuestionType.YesNo, "Elément non validée !",
                                              "Les caractéristiques de cet élément ont été modifiées." & Environment.NewLine & "Voulez-vous valider ces modifications ?")
            If rep = UserMessageResponse.Yes Then
                btnValider_Click(btnCancel, EventArgs.Empty)
                Exit Sub
            End If
        End If
        ' Reload and the cancel notification run unless the user chose to save above.
        _Element.Reload()

        ' Listeners receive the reloaded element together with a cancellation action.
        OnElementUpdated(New ElementUpdatedEventArgs(_Element, ActionRealiseSurObjet.AnnulationValidationObjet))
        Me.Close()
    End Sub

#End Region

#Region "SQL"
    Private Sub btnNewTable_Click(sender As Object, e As EventArgs) Handles btnNewTable.Click
        If _Element IsNot Nothing Then
            Using oFrm As New MajTable(_ModeAdmin)
                AddHandler oFrm.TableUpdated, AddressOf fMajTable_TableUpdated
                ' The new table is created with CodeElement set to the element's IdElement, which
                ' links it to this element.
                oFrm.LoadTable(New Table With {.CodeElement = _Element.IdElement}, ModeMajObjet.Creation)
                oFrm.ShowDialog(InitialFormPosition.CenterParent, Me)
                RemoveHandler oFrm.TableUpdated, AddressOf fMajTable_TableUpdated
            End Using

            ' The count is refreshed after the dialog closes, whatever the outcome in the dialog.
            CompteTables()
        End If

    End Sub

    Private Sub btnModTable_Click(sender As Object, e As EventArgs) Handles btnModTable.Click
        OpenTableForModification()
    End Sub

    Private Sub btnSupprTable_Click(sender As Object, e As EventArgs) Handles btnSupprTable.Click
        Dim oTable As Table = TryCast(dBindTables.Current, Table)

        If oTable IsNot Nothing Then
            ' The table leaves the list only when Delete returns True. The bindings and the count
            ' are refreshed in either case.
            If oTable.Delete Then _Element.Tables.Remove(oTable)
            dBindTables.ResetBindings(False)
            dBindElement.ResetBindings(False)
            CompteTables()
        End If
    End Sub

    ''' <summary>
    ''' Creation appends the returned table. Modification replaces the entry with the same ObjectId
    ''' and ignores the result if no match is found (index -1). Every other action leaves the list
    ''' unchanged but still refreshes the bindings and the count.
    ''' </summary>
    Private Sub fMajTable_TableUpdated(ByVal sender As Object, ByVal e As TableUpdatedEventArgs)
        If e.CurrentTable IsNot Nothing Then
            Select Case e.Action
                Case ActionRealiseSurObjet.Creation
                    _Element.Tables.Add(e.CurrentTable)
                Case ActionRealiseSurObjet.Modification
                    Dim iidx As Integer = _Element.Tables.FindObjectIndexByGuid(e.CurrentTable.ObjectId)
                    If iidx <> -1 Then
                        _Element.Tables(iidx) = e.CurrentTable
                    End If
                Case ActionRealiseSurObjet.Delete
                    'Do Nothing
                Case ActionRealiseSurObjet.Validation
                    'Do Nothing
                Case ActionRealiseSurObjet.AnnulationValidationObjet
                    'Do Nothing
            End Select

            dBindTables.ResetBindings(False)
            dBindElement.ResetBindings(False)
            CompteTables()
        End If
    End Sub
#End Region

#Region "Common Element"
    Private Sub Txt_Titre_Leave(sender As Object, e As EventArgs) Handles txtTitre.Leave
        ' Titles are always stored in upper case. Descriptions are upper-cased only for title
        ' elements, as the next handler shows.
        txtTitre.Text = txtTitre.Text.ToUpperInvariant
    End Sub

    Private Sub Txt_Description_Leave(sender As Object, e As EventArgs) Handles txtDescription.Leave
        If _Element IsNot Nothing AndAlso _Element.TypePanel = TypePanel.Titre Then
            txtDescription.Text = txtDescription.Text.ToUpperInvariant
        End If
    End Sub

    Private Sub Txt_Titre_TextChanged(sender As Object, e As EventArgs) Handles txtTitre.TextChanged
        If _Element IsNot Nothing Then
            If _Element.TypePanel = TypePanel.Fichier Then
                ' The caption follows the title as it is typed, already upper-cased as the Leave
                ' handler will store it.
                Me.Text = "Propriétés de l'élément <" + txtTitre.Text.ToUpperInvariant + ">"
            ElseIf _Element.TypePanel = TypePanel.Titre Then
                Me.Text = "Propriétés du titre <" + txtTitre.Text.ToUpperInvariant + ">"
            End If
        End If
    End Sub
#End Region

#Region "Handler Grid"
    Private Sub dGridTables_DoubleClick(sender As Object, e As EventArgs) Handles dGridTables.DoubleClick
        OpenTableForModification()
    End Sub

    Private Sub dBindTables_CurrentChanged(sender As Object, e As EventArgs) Handles dBindTables.CurrentChanged
        ' A change of selection in the tables grid re-evaluates which table buttons are available.
        MajBoutons()
    End Sub
#End Region

    ''' <summary>
    ''' This typed wrapper and the ones below let the combos hold enum ids. Each shadowed Add builds
    ''' the matching item from an id and a description.
    ''' </summary>
    Private NotInheritable Class TypePanelComboItem : Inherits ComboItem(Of TypePanel, String)
        Public Sub New(id As TypePanel, description As String)
            MyBase.New(id, description)
        End Sub
    End Class

    Private NotInheritable Class TypePanelComboItemCollection : Inherits ComboItemCollection(Of TypePanel, String, TypePanelComboItem)
        Public Sub New()
            MyBase.New(False)
        End Sub

        Public Shadows Sub Add(ByVal id As TypePanel, ByVal description As String)
            MyBase.Add(New TypePanelComboItem(id, description))
        End Sub
    End Class

    Private NotInheritable Class ModeRechargementComboItem : Inherits ComboItem(Of ModeRechargement, String)
        Public Sub New(id As ModeRechargement, description As String)
            MyBase.New(id, description)
        End Sub
    End Class

    Private NotInheritable Class ModeRechargementComboItemCollection : Inherits ComboItemCollection(Of ModeRechargement, String, ModeRechargementComboItem)
        Public Sub New()
            MyBase.New(False)
        End Sub

        Public Shadows Sub Add(ByVal id As ModeRechargement, ByVal description As String)
            MyBase.Add(New ModeRechargementComboItem(id, description))
        End Sub
    End Class

    ''' <summary>
    ''' Raised on a successful save and on cancel, with the element and the action taken.
    ''' </summary>
    Public Event ElementUpdated As EventHandler(Of ElementUpdatedEventArgs)

    Private Sub OnElementUpdated(e As ElementUpdatedEventArgs)
        RaiseEvent ElementUpdated(Me, e)
    End Sub
End Class
End Namespace
