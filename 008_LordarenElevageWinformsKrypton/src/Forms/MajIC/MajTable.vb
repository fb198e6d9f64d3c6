' A dialog that creates or edits a table definition together with its ordered list of SQL
' instructions. LoadTable must be called before the form is shown: it stores the object returned
' by tbl.Copy(), fills the combo lists, binds that object and sets the controls. Each instruction
' is edited in a child MajInstruction dialog, and that dialog's InstructionUpdated event writes
' the result back into the table's InstructionsSql collection. Validating raises TableUpdated with
' that object and the action, then closes the form. The admin flag, fixed at construction, decides
' which controls are editable.
Imports System.ComponentModel
Imports GallaTor.Common
Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports GallaTor.UI.Core
Imports GallaTor.UI.Specialized
Imports GallaTor.Winforms.Core
Imports GallaTor.Winforms.Krypton.Forms
Imports Lordaren.Elevage.Objets.MajIC

Namespace Forms.MajIC
Public NotInheritable Class MajTable : Inherits BaseForm

#Region "Evènements"

    ''' <summary>
    ''' Raised only from btnValider_Click after Validate succeeds, carrying the object bound to the
    ''' form rather than the tbl passed to LoadTable.
    ''' </summary>
    Public Event TableUpdated As EventHandler(Of TableUpdatedEventArgs)

    Private Sub OnTableUpdated(e As TableUpdatedEventArgs)
        RaiseEvent TableUpdated(Me, e)
    End Sub

#End Region

#Region "Contructeurs"

    ''' <summary>
    ''' modeAdmin cannot change for the life of the form; MajBoutons applies it to the controls.
    ''' </summary>
    Public Sub New(modeAdmin As Boolean)

        ' Cet appel est requis par le concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        _ModeAdmin = modeAdmin

    End Sub

    Private Sub Form_Activated(sender As Object, e As EventArgs) Handles Me.Activated

        ' In read-only mode every editing control is disabled, so focus goes to the close button
        ' each time the form is activated.
        If Not _ModeAdmin Then btnClose.Focus()

    End Sub

#End Region

#Region "Méthodes de chargement"

    Public Sub LoadTable(tbl As Table, mode As ModeMajObjet)

        If tbl Is Nothing Then Throw New ArgumentNullException("tbl")

        ' Edits go to the object returned by Copy, and that object, not tbl, is what TableUpdated
        ' later hands to the caller.
        _Table = tbl.Copy()
        _ModeMaj = mode

        If _ModeMaj = ModeMajObjet.Creation Then
            MessageLogger.Logger(LogMode.Trace, "Ouverture d'une nouvelle table")
            Me.BanniereTitre = "Création d'une nouvelle table"
            Me.BanniereTexte = "Remplissez les caractéristiques de cette nouvelle table et terminez par le bouton Valider."
        Else
            MessageLogger.Logger(LogMode.Trace, "Ouverture de la table '{0} ({1})".ToFormatInvariant(_Table.TitreTable, _Table.IdTable))
            Me.BanniereTitre = "Modification d'une table"
            Me.BanniereTexte = "Modifiez les caractéristiques de cette table et terminez par le bouton Valider."
        End If

        ' Set from TitreTable at load; after that, Txt_NOMTBL_TextChanged keeps the title in step
        ' with the name field.
        Text = "Propriétés de la table <{0}>".ToFormatInvariant(_Table.TitreTable)

        ' The combo item lists are built before DataSource is set, so the bound values have items
        ' to select when the binding pushes them in.
        LoadCombos()
        dBindTable.DataSource = _Table

        ' Runs after binding because it reads the deletion mode now selected in cmbModeEffacement.
        MajAfficheSqlEffacement()
        MajBoutons()

    End Sub

    Private Sub LoadCombos()

        ' One item per ModeEffacement value, each with its display label.
        Dim modeEffacementItems = New ModeEffacementComboItemCollection() From
                                  {
                                      {ModeEffacement.NonDefini, "[Non défini]"},
                                      {ModeEffacement.Aucun, "Pas d'effacement"},
                                      {ModeEffacement.SelonInstructionSql, "Effacement selon requête SQL"},
                                      {ModeEffacement.Total, "Effacement total"}
                                  }
        cmbModeEffacement.Initialize(modeEffacementItems)

        Dim ProcsDebut = New StringComboItemCollection()
        Dim ProcsCharge = New StringComboItemCollection()
        Dim ProcsFin = New StringComboItemCollection()

        ' Three separate lists (before, load, after), each filled with the pair (ProcedureName,
        ' Name) of every stored procedure its loader returns.
        For Each sp As StoredProcs In StoredProcsCollection.LoadProcsTableBefore()
            ProcsDebut.Add(sp.ProcedureName, sp.Name)
        Next

        For Each sp As StoredProcs In StoredProcsCollection.LoadProcsTableCharge()
            ProcsCharge.Add(sp.ProcedureName, sp.Name)
        Next

        For Each sp As StoredProcs In StoredProcsCollection.LoadProcsTableAfter()
            ProcsFin.Add(sp.ProcedureName, sp.Name)
        Next

        cmbSPTBBE.Initialize(ProcsDebut)
        cmbSPTBCH.Initialize(ProcsCharge)
        cmbSPTBAF.Initialize(ProcsFin)

    End Sub

#End Region

    ''' <summary>
    ''' Moves the instructions grid while its bottom edge stays fixed. If the SQL box is shown, the
    ''' grid starts 6 pixels below it. Otherwise the grid starts where the box starts. Example: box
    ''' at Y=100 with height 60 and grid bottom at 400 gives top 166 and height 234 when shown, or
    ''' top 100 and height 300 when hidden.
    ''' </summary>
    Private Sub MajAfficheSqlEffacement()

        Dim modeSup = CType(cmbModeEffacement.SelectedModel, ModeEffacement)

        ' Measured before the grid is moved, so the bottom edge is kept whatever the new top is.
        Dim positionBottomGrid As Integer = hgrInstructions.Location.Y + hgrInstructions.Height
        Dim ptLocation As Point
        Dim szTaille As Size

        If modeSup = ModeEffacement.SelonInstructionSql Then
            txtSqlEffacement.Visible = True
            ptLocation = New Point(hgrInstructions.Location.X, txtSqlEffacement.Location.Y + txtSqlEffacement.Height + 6)
            szTaille = New Size(hgrInstructions.Size.Width, positionBottomGrid - ptLocation.Y)
        Else
            txtSqlEffacement.Visible = False
            ptLocation = New Point(hgrInstructions.Location.X, txtSqlEffacement.Location.Y)
            szTaille = New Size(hgrInstructions.Size.Width, positionBottomGrid - ptLocation.Y)
        End If

        With hgrInstructions
            .Location = ptLocation
            .Size = szTaille
        End With

    End Sub

    Private Sub Txt_NOMTBL_Leave(sender As Object, e As EventArgs) Handles txtNOMTBL.Leave
        ' Table names are forced to upper case, using the invariant culture, whenever the field
        ' loses focus.
        txtNOMTBL.Text = txtNOMTBL.Text.ToUpperInvariant()
    End Sub

    Private Sub Txt_NOMTBL_TextChanged(sender As Object, e As EventArgs) Handles txtNOMTBL.TextChanged
        Me.Text = "Propriétés de la table <{0}>".ToFormatInvariant(txtNOMTBL.Text)
    End Sub

    Private Sub cmbModeEffacement_ValueChanged(sender As Object, e As EventArgs) Handles cmbModeEffacement.ValueChanged
        MajAfficheSqlEffacement()
    End Sub

#Region "Méthodes liées aux instructions"

    Private Sub OpenInstructionForModification()

        ' Uses the binding source's current item, so nothing happens when the list is empty or the
        ' item is not an InstructionSql.
        Dim instruction = TryCast(dBindInstructions.Current, InstructionSql)

        If instruction IsNot Nothing Then
            Using fMajInstruction = New MajInstruction(_ModeAdmin, instruction, ModeMajObjet.Modification)
                ' The handler is attached only while the modal dialog is open and is detached
                ' before the dialog is disposed.
                AddHandler fMajInstruction.InstructionUpdated, AddressOf fMajInstruction_InstructionUpdated
                fMajInstruction.ShowDialog(InitialFormPosition.CenterParent, Me)
                RemoveHandler fMajInstruction.InstructionUpdated, AddressOf fMajInstruction_InstructionUpdated
            End Using
        End If

    End Sub

    Private Sub fMajInstruction_InstructionUpdated(sender As Object, e As InstructionUpdatedEventArgs)

        If e.CurrentInstruction IsNot Nothing Then

            Select Case e.Action
                Case ActionRealiseSurObjet.Creation
                    ' New instructions are appended at the end of the collection.
                    _Table.InstructionsSql.Add(e.CurrentInstruction)

                Case ActionRealiseSurObjet.Modification
                    ' On doit replacer l'instruction mise à jour à l'endroit où était la version originale dans la collection.
                    Dim idx As Integer = _Table.InstructionsSql.FindObjectIndexByGuid(e.CurrentInstruction.ObjectId)
                    ' If no instruction with that ObjectId is found, the edited version is dropped
                    ' and the collection stays as it was.
                    If idx <> -1 Then
                        _Table.InstructionsSql.Item(idx) = e.CurrentInstruction
                    End If
            End Select

            ' Both sources are reset so the grid and the table fields show the changed collection;
            ' MajBoutons then refreshes the count and the buttons.
            dBindInstructions.ResetBindings(False)
            dBindTable.ResetBindings(False)
            MajBoutons()

        End If

    End Sub

    Private Sub dGridInstructions_DoubleClick(sender As Object, e As EventArgs) Handles dGridInstructions.DoubleClick
        OpenInstructionForModification()
    End Sub

    Private Sub btnValider_Click(sender As Object, e As EventArgs) Handles btnValider.Click

        ' If validation fails, no event is raised and the form stays open.
        If _Table IsNot Nothing AndAlso _Table.Validate() Then

            If _ModeMaj = ModeMajObjet.Creation Then
                OnTableUpdated(New TableUpdatedEventArgs(_Table, ActionRealiseSurObjet.Creation))
            Else
                OnTableUpdated(New TableUpdatedEventArgs(_Table, ActionRealiseSurObjet.Modification))
            End If

            ' Closing comes after the event, so handlers run while the form is still open.
            Me.Close()

        End If

    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click

        ' With no table loaded, the button does nothing and the form stays open.
        If _Table IsNot Nothing Then

            If _Table.IsDirty Then

                ' EstPersistant only changes the wording, for an existing table or one not yet
                ' created; answering No closes the form and discards the changes.
                If _Table.EstPersistant Then

                    Dim rep = UserMessage.MessageQuestion(
                    MessageQuestionType.YesNo,
                    "Table non validée !",
                    "Les caractéristiques de cette table ont été modifiées." + Environment.NewLine +
                    "Voulez-vous valider ces modifications ?")

                    ' The Return skips the Close below. btnValider_Click closes the form only when
                    ' validation passes, so an invalid table keeps the form open.
                    If rep = UserMessageResponse.Yes Then btnValider_Click(btnClose, EventArgs.Empty) : Return

                Else

                    Dim rep = UserMessage.MessageQuestion(
                    MessageQuestionType.YesNo,
                    "Table non validée !",
                    "Cette table est sur le point d'être créée." + Environment.NewLine +
                    "Voulez-vous valider la création de cette table ?")

                    If rep = UserMessageResponse.Yes Then btnValider_Click(btnClose, EventArgs.Empty) : Return

                End If

            End If

            Me.Close()

        End If

    End Sub

    Private Sub btnNewInstruction_Click(sender As Object, e As EventArgs) Handles btnNewInstruction.Click

        If _Table IsNot Nothing Then

            ' The new instruction takes the next order number (3 instructions give Ordre 4). It
            ' reaches the collection only if the dialog raises InstructionUpdated with the
            ' Creation action, so cancelling adds nothing.
            Dim intr = New InstructionSql() With {.CodeTable = _Table.IdTable,
                                                  .Ordre = dBindInstructions.Count + 1,
                                                  .AvecDepartement = False,
                                                  .CodeConnexion = ConnexionRechargement.NonDefini,
                                                  .TimeOutHours = 6}
            Using fMajInstruction = New MajInstruction(_ModeAdmin, intr, ModeMajObjet.Creation)
                AddHandler fMajInstruction.InstructionUpdated, AddressOf fMajInstruction_InstructionUpdated
                fMajInstruction.ShowDialog(InitialFormPosition.CenterParent, Me)
                RemoveHandler fMajInstruction.InstructionUpdated, AddressOf fMajInstruction_InstructionUpdated
            End Using

            MajBoutons()

        End If

    End Sub

    Private Sub btnModInstruction_Click(sender As Object, e As EventArgs) Handles btnModInstruction.Click
        OpenInstructionForModification()
    End Sub

    Private Sub btnSupprInstruction_Click(sender As Object, e As EventArgs) Handles btnSupprInstruction.Click

        Dim intr = TryCast(dBindInstructions.Current, InstructionSql)

        If intr IsNot Nothing Then
            ' The item leaves the collection only when its Delete call returns True; the views are
            ' refreshed either way.
            If intr.Delete Then _Table.InstructionsSql.Remove(intr)
            dBindInstructions.ResetBindings(False)
            dBindTable.ResetBindings(False)
            MajBoutons()
        End If

    End Sub

    Private Sub CompteInstructions()

        ' The instruction count is shown in the grid's header description.
        hgrInstructions.ValuesPrimary.Description = "Nb : {0}".ToFormatInvariant(dBindInstructions.Count)

    End Sub

#End Region

#Region "Méthodes de gestion des boutons"

    Private Sub MajBoutons()

        If _Table IsNot Nothing Then

            txtNOMTBL.TextEnabled = _ModeAdmin
            cmbSPTBBE.ListeEnabled = _ModeAdmin
            cmbSPTBCH.ListeEnabled = _ModeAdmin
            txtNOTBLO.TextEnabled = _ModeAdmin
            cmbSPTBAF.ListeEnabled = _ModeAdmin
            cmbModeEffacement.ListeEnabled = _ModeAdmin
            txtSqlEffacement.TextEnabled = _ModeAdmin
            btnValider.Enabled = _ModeAdmin

            btnNewInstruction.Enabled = _ModeAdmin

            If _ModeAdmin Then
                ' Modify and delete need exactly one selected grid row. In read-only mode both are
                ' always disabled, and btnClose is never changed here.
                btnModInstruction.Enabled = (dGridInstructions.SelectedRows.Count = 1)
                btnSupprInstruction.Enabled = (dGridInstructions.SelectedRows.Count = 1)
            Else
                btnModInstruction.Enabled = _ModeAdmin
                btnSupprInstruction.Enabled = _ModeAdmin
            End If

            CompteInstructions()

        End If

    End Sub

#End Region

#Region "Membres privés"

    ''' <summary>
    ''' Set once in the constructor; read by MajBoutons, Form_Activated and the MajInstruction
    ''' dialogs.
    ''' </summary>
    Private ReadOnly _ModeAdmin As Boolean
    Private _ModeMaj As ModeMajObjet
    Private _Table As Table
    Private _Disposed As Boolean = False

#End Region

#Region "Classes privées"

    Private NotInheritable Class ModeEffacementComboItem
        Inherits ComboItem(Of ModeEffacement, String)

        Public Sub New(id As ModeEffacement, description As String)
            ' The enum value is passed to the base as both the key and the third argument.
            MyBase.New(id, description, id)
        End Sub

    End Class

    Private NotInheritable Class ModeEffacementComboItemCollection
        Inherits ComboItemCollection(Of ModeEffacement, String, ModeEffacementComboItem)

        Public Sub New()
            MyBase.New(False)
        End Sub

        Public Overloads Sub Add(id As ModeEffacement, description As String)
            MyBase.Add(New ModeEffacementComboItem(id, description))
        End Sub

    End Class

#End Region

End Class
End Namespace
