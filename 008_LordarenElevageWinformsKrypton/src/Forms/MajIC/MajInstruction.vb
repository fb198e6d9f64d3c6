' Shows an SQL instruction in a dialog, bound to a copy of the instruction, so that admin users
' can edit it and other users can only view it. The constructor loads the copy, fills the two
' combo lists and binds the copy. MajAffiche then decides which controls are editable from the
' admin flag and the department checkbox. Validating raises InstructionUpdated with the copy and
' whether it was a creation or a modification. The close button offers to validate pending changes
' before the form closes.
Imports GallaTor.Common
Imports Lordaren.Elevage.Objets.MajIC
Imports GallaTor.UI.Core
Imports GallaTor.UI.Specialized
Imports GallaTor.Objets.Core
Imports GallaTor.Winforms.Krypton.Forms
Imports GallaTor.Extensions.StringExtensions

Namespace Forms.MajIC
Public NotInheritable Class MajInstruction
    Inherits BaseForm

    ''' <summary>
    ''' A typed combo entry that pairs a ConnexionRechargement value with its display label.
    ''' </summary>
    Private NotInheritable Class ConnexionRechargementComboItem
        Inherits ComboItem(Of ConnexionRechargement, String)
        Public Sub New(ByVal id As ConnexionRechargement, ByVal description As String)
            MyBase.New(id, description)
        End Sub
    End Class

    ''' <summary>
    ''' Its Add overload builds each entry from an id and a label, so LoadCombos can fill
    ''' cmbTypeConnexionIC in one call per value.
    ''' </summary>
    Private NotInheritable Class ConnexionRechargementComboItemCollection
        Inherits ComboItemCollection(Of ConnexionRechargement, String, ConnexionRechargementComboItem)

        Public Sub New()
            MyBase.New(False)
        End Sub

        Public Overloads Sub Add(ByVal id As ConnexionRechargement, ByVal description As String)
            MyBase.Add(New ConnexionRechargementComboItem(id, description))
        End Sub
    End Class

    ''' <summary>
    ''' Set once at construction. It gates every editable control and the Valider button.
    ''' </summary>
    Private ReadOnly _ModeAdmin As Boolean
    Private _ModeMaj As ModeMajObjet
    ''' <summary>
    ''' The copy made in LoadInstruction and bound to dBindInstruction. Edits land here, not on the
    ''' object the caller passed in.
    ''' </summary>
    Private _Instruction As InstructionSql

    ''' <summary>
    ''' Raised only from Btn_Valider_Click, after _Instruction.Validate succeeds.
    ''' </summary>
    Public Event InstructionUpdated As EventHandler(Of InstructionUpdatedEventArgs)

    Private Sub OnInstructionUpdated(ByVal e As InstructionUpdatedEventArgs)
        RaiseEvent InstructionUpdated(Me, e)
    End Sub

    Public Sub New(ByVal modeAdmin As Boolean, ByVal instr As InstructionSql, ByVal mode As ModeMajObjet)
        InitializeComponent()

        ' The null check runs after InitializeComponent, so when it throws, the controls exist but
        ' nothing is bound.
        If instr Is Nothing Then
            Throw New ArgumentNullException("instr")
        End If

        _ModeAdmin = modeAdmin
        LoadInstruction(instr, mode)
    End Sub

    ''' <summary>
    ''' Load fires after the constructor has already run LoadInstruction, so MajAffiche and the
    ''' timeout validation run a second time. Users who are not admins get focus on Close because
    ''' Valider is disabled for them.
    ''' </summary>
    Private Sub Form_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        MajAffiche()
        txtTimeOut.Validate()
        If Not _ModeAdmin Then Btn_Close.Focus()
    End Sub

    Private Sub LoadInstruction(ByVal instr As InstructionSql, ByVal mode As ModeMajObjet)
        ' The combos are filled before the binding source receives its data source, so the lists
        ' already hold their entries when the bound values are pushed to the controls.
        LoadCombos()
        _Instruction = instr.Copy
        _ModeMaj = mode
        ' The mode only chooses the caption, the banner and the log text here. It is kept in
        ' _ModeMaj so the validate step can report creation versus modification.
        If _ModeMaj = ModeMajObjet.CreationObjet Then
            Me.Text = "Propriétés de l'instruction SQL "
            MessageLogger.Logger(LogMode.ApplicationAction, "Ouverture d'une nouvelle instruction SQL")
            Me.BanniereTitre = "Création d'une nouvelle instruction SQL"
            Me.BanniereTexte = "Remplissez les caractéristiques de cette nouvelle instruction SQL et terminez par le bouton Valider."
        Else
            Me.Text = "Propriétés de l'instruction SQL n°{0}".ToFormatInvariant(_Instruction.IdInstuctionSql)
            MessageLogger.Logger(LogMode.ApplicationAction, "Ouverture de l'instruction SQL n°{0}".ToFormatInvariant(_Instruction.IdInstuctionSql))
            Me.BanniereTitre = "Modification d'une table"
            Me.BanniereTexte = "Modifiez les caractéristiques de cette table et terminez par le bouton Valider."
        End If

        Me.dBindInstruction.DataSource = _Instruction
        ' Passing False refreshes only the bound values, not the schema, so the controls pick up
        ' the copy just assigned.
        Me.dBindInstruction.ResetBindings(False)
        txtTimeOut.Validate()
        MajAffiche()
    End Sub

    Private Sub LoadCombos()
        Dim typeConnex = New ConnexionRechargementComboItemCollection()
        typeConnex.Add(ConnexionRechargement.NonDefini, "[Non défini]")
        typeConnex.Add(ConnexionRechargement.EDE67, "Infocentre EDE67 - Dept. 67")
        typeConnex.Add(ConnexionRechargement.EDE68, "Infocentre EDE68 - Dept. 68")
        typeConnex.Add(ConnexionRechargement.EDE52, "Infocentre EDE52 - Dept. 52")
        typeConnex.Add(ConnexionRechargement.Info3CE, "Infocentre 3CE - Dept. 52/57/67/68")
        typeConnex.Add(ConnexionRechargement.OSVosgienne, "Infocentre OS Vosgienne")
        typeConnex.Add(ConnexionRechargement.ICMirroir, "Infocentre complémentaire (icmirroir)")
        typeConnex.Add(ConnexionRechargement.GDS67, "Infocentre GDS 67")
        typeConnex.Add(ConnexionRechargement.GDS68, "Infocentre GDS 68")

        Dim colDepts = New StringComboItemCollection()
        ' The empty code is added first, so SelectFirstItem in MajAffiche reverts the department
        ' to "[Non défini]".
        colDepts.Add("", "[Non défini]")
        colDepts.Add("67", "67 - DALTERIO")
        colDepts.Add("68", "68 - HAUT-RHIN")
        colDepts.Add("52", "52 - HAUTE-MARNE")
        colDepts.Add("57", "57 - MOSELLE")

        cmbTypeConnexionIC.Initialize(typeConnex)
        cmbDepartement.Initialize(colDepts)
    End Sub

    Private Sub MajAffiche()
        Me.nupOrdre.Enabled = _ModeAdmin
        Me.cmbTypeConnexionIC.ListeEnabled = _ModeAdmin
        Me.ckAvecDepartement.Enabled = _ModeAdmin
        Me.txtTimeOut.TextEnabled = _ModeAdmin
        Me.txtSQL.TextEnabled = _ModeAdmin
        Me.Btn_Valider.Enabled = _ModeAdmin
        Me.txtTimeOut.Validate()
        If _Instruction IsNot Nothing Then
            ' The department list is editable only when the user is an admin and the checkbox is
            ' checked. Unchecking it disables the list and resets it to the first entry. For
            ' example, an admin who unchecks the box sees the combo greyed out and set back to the
            ' empty code.
            If ckAvecDepartement.Checked Then
                cmbDepartement.ListeEnabled = _ModeAdmin
            Else
                cmbDepartement.ListeEnabled = False
                cmbDepartement.SelectFirstItem()
            End If
        End If
    End Sub

    Private Sub Btn_Valider_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_Valider.Click
        ' If Validate returns False, the form stays open and no event is raised.
        If _Instruction IsNot Nothing AndAlso _Instruction.Validate() Then
            If _ModeMaj = ModeMajObjet.CreationObjet Then
                OnInstructionUpdated(New InstructionUpdatedEventArgs(_Instruction, ActionRealiseSurObjet.CreationObjet))
            Else
                OnInstructionUpdated(New InstructionUpdatedEventArgs(_Instruction, ActionRealiseSurObjet.ModificationObjet))
            End If
            Me.Close()
        End If
    End Sub

    Private Sub Btn_Close_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_Close.Click
        If _Instruction IsNot Nothing Then
            ' Clean instructions close without a prompt. A persistent instruction is asked about
            ' its modifications, while a new one is asked about its creation.
            If _Instruction.IsDirty Then
                If _Instruction.EstPersistant Then
                    If UserMessage.MessageQuestion(MessageQuestionType.YesNo, "Instruction SQL non validée !", String.Concat("Les caractéristiques de cette instruction SQL ont été modifiées.", Environment.NewLine, "Voulez-vous valider ces modifications ?")) = UserMessageResponse.Yes Then
                        Me.Btn_Valider_Click(Me.Btn_Close, EventArgs.Empty)
                    End If
                Else
                    If UserMessage.MessageQuestion(MessageQuestionType.YesNo, "Instruction SQL non validée !", String.Concat("Cette instruction SQL est sur le point d'être créée.", Environment.NewLine, "Voulez-vous valider la création de cette instruction SQL ?")) = UserMessageResponse.Yes Then
                        Me.Btn_Valider_Click(Me.Btn_Close, EventArgs.Empty)
                    End If
                End If
            End If
            ' This runs whatever the user answered and whether or not validation passed, so
            ' unvalidated edits to the copy are dropped with the form.
            Me.Close()
        End If
    End Sub

    Private Sub ckAvecDepartement_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ckAvecDepartement.CheckedChanged
        ' Re-evaluates the enabled states at once, so toggling the checkbox immediately enables or
        ' resets the department combo.
        MajAffiche()
    End Sub
End Class
End Namespace
