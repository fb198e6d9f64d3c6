' Main window that lays elements out on a grid of named cell panels, lets the user choose a
' program and what each element displays, and runs the table update for program "DI" while showing
' its progress. BuildForm builds a 22-row by 6-column main grid and a hidden 1-by-3 admin strip,
' then puts one MajICPanel for each loaded Element into the cell named "{panel}_{column}_{line}".
' CreationControle, GiveMajIcPanel and the drag-and-drop handlers all find cells again by that
' naming. In admin mode, dragging a placed element moves it to an empty cell, dragging an admin
' template copies a new element into an empty cell, and dropping on the third admin cell deletes
' the element. Btn_MAJ_Click sets _BMajRunning and locks the controls while InfocentreLoader runs;
' For_FormClosing refuses to close until the Finally block clears the flag.
#Region "Imports"
Imports Lordaren.Elevage.Objets
Imports Lordaren.Elevage.Objets.MajIC
Imports Lordaren.Elevage.Common
Imports Lordaren.Elevage.Winforms.Krypton.Controls
Imports Lordaren.Elevage.Winforms.Krypton.Controls.MajIC
Imports Lordaren.Elevage.Winforms.Krypton.Forms
Imports Lordaren.Elevage.Winforms.Krypton.Forms.MajIC
Imports Lordaren.Elevage.Process
Imports GallaTor
Imports Lordaren.Progs
Imports Lordaren.Progs.Common
Imports Lordaren.Progs.Objets
Imports Lordaren.Progs.Objets.Security
Imports Lordaren.Progs.Winforms.Krypton.Security
Imports GallaTor.Common
Imports GallaTor.Config
Imports GallaTor.Extensions
Imports GallaTor.Objets
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Security
Imports GallaTor.UI.Specialized
Imports GallaTor.Winforms
Imports GallaTor.Winforms.Core
Imports GallaTor.Winforms.Krypton.Controls
Imports GallaTor.Winforms.Krypton.Forms
Imports System.ComponentModel
#End Region

Namespace ClientWinforms
Public NotInheritable Class FenetrePrincipale
    Inherits BaseForm

#Region "Declarations"
    ''' <summary>
    ''' Row count of the main grid; BuildPanels also uses it as the height in pixels of every cell.
    ''' </summary>
    Const _NB_LIGNES_PANEL = 22
    ''' <summary>
    ''' Column count of the main grid: the last column starts at Left (5 * 150) + 2 = 752 and ends
    ''' at 889, inside the 920 px main panel.
    ''' </summary>
    Const _NB_COLONNES_PANEL = 6
    ''' <summary>
    ''' True only while Btn_MAJ_Click runs; For_FormClosing cancels any close while it is set.
    ''' </summary>
    Private _BMajRunning As Boolean
    ''' <summary>
    ''' Main grid container; its Name is the prefix of every cell name, and MajPanels finds it again
    ''' through that Name.
    ''' </summary>
    Private _CtlMainPanel As Panel
    ''' <summary>
    ''' Admin strip holding the two templates and the delete cell; it is visible only while
    ''' Ck_ModeAdmin is checked.
    ''' </summary>
    Private _CtlAdminPanel As Panel
    ''' <summary>
    ''' WithEvents wires the ProcessIC_* handlers to whichever loader is assigned here, so each new
    ''' instance created by Btn_MAJ_Click is hooked automatically.
    ''' </summary>
    Private WithEvents _ProcessIC As Lordaren.Elevage.Process.MajIC.InfocentreLoader

#End Region

#Region "Types imbriqués"
    ''' <summary>
    ''' Stored in each cell's Tag by BuildPanels; Element_DragDrop reads it to learn which column
    ''' and line an element was dropped on.
    ''' </summary>
    Private Structure PanelInfo
        Dim NumLigne, NumColonne As Byte
    End Structure

    ''' <summary>
    ''' Pairs a TypeInfoAffiche value with its label so cmbInfoAffiche returns the enum value as
    ''' SelectedValue.
    ''' </summary>
    Private Class TypeInfoAfficheComboItem
        Inherits GallaTor.UI.Core.ComboItem(Of TypeInfoAffiche, String)

        Public Sub New(id As TypeInfoAffiche, description As String)
            MyBase.New(id, description)
        End Sub

    End Class

    Private Class TypeInfoAfficheComboItemCollection
        Inherits GallaTor.UI.Core.ComboItemCollection(Of TypeInfoAffiche, String, TypeInfoAfficheComboItem)

        Public Sub New()
            MyBase.New(False)
        End Sub

        ''' <summary>
        ''' Builds the typed item from an id and a label, so For_Load can fill the list with plain
        ''' pairs.
        ''' </summary>
        Public Overloads Sub Add(id As TypeInfoAffiche, description As String)
            MyBase.Add(New TypeInfoAfficheComboItem(id, description))
        End Sub

    End Class

#End Region

#Region "Constructeur de la classe"
    Public Sub New()
        InitializeComponent()
        ' Skipped in design mode, so the palette is applied and the form refreshed only at run
        ' time.
        If Not Me.DesignMode Then
            MajIC_KryptonManager.GlobalPalette = MajIC_Palette
            Refresh()
        End If
    End Sub

#End Region


#Region "GESTION DE LA FORM"

#Region "Evènements de la form"
    '---------------------------------------------------------------------------------------
    Private Sub For_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ShowStatusStrip = False

        ' The execution context is used here only to add the pre-production marker to the title.
        Dim ctxt As ContexteExecution = ApplicationContext.GetContextValue("MAJIC_CONTEXT")

        MessageLogger.Logger(GallaTor.Common.LogMode.Debug, "Initialisation de FenetrePrincipale")
        Dim prgInfo As New GallaTor.Config.ProgramInfo
        Dim infoPreproc As String = String.Empty
        If ctxt.Mode = ModeExecProg.PreProduction Then infoPreproc = "[PRE-PRODUCTION]"
        ' With mode PreProduction the title reads "... v. <version> [PRE-PRODUCTION]
        ' (<architecture>)"; in any other mode {1} is empty and the version and architecture are
        ' separated by two spaces.
        Me.Text = "MAJ IC - Mise à jour des tables à partir de l'Infocentre BELTEREX - v. {0} {1} ({2})".ToFormatInvariant(
                    prgInfo.ExeSemanticVersion,
                    infoPreproc,
                    prgInfo.ArchitectureName)

        ' Logging the finished title records the version, the mode and the architecture at the
        ' start of each session.
        MessageLogger.Logger(LogMode.Info, Me.Text)

        LblStatut_NomUtilisateur.Image = cmpUserInfo.UserIcon.ToBitmap
        LblStatut_NomUtilisateur.Text = cmpUserInfo.UserName

        ' TryCast yields Nothing when the current user is not a LordarenUser, so every later use
        ' of Us checks for Nothing first.
        Dim Us As LordarenUser = TryCast(Me.CurrentUser, LordarenUser)
        ' Without a LordarenUser, a placeholder is shown instead of the server name.
        LblStatut_BaseDeDonnee.Text = If(Us Is Nothing,
                                         " ---.---.----.---",
                                         " " & Us.ServeurSql.ServerNameOrIp)

        ' BuildForm runs before the combos are filled, so the grid and its MajICPanels exist
        ' before the ValueChanged handlers, which walk them through MajPanels, can run.
        BuildForm()

        'Chargement des programmes disponibles
        Dim programmes As New StringComboItemCollection
        For Each p As RefProgramme In RefProgrammeCollection.Load
            ' The RefProgramme itself is stored with its IdProgramme and description, so
            ' cmbProgramme.SelectedModel hands back the full object.
            programmes.Add(p.IdProgramme, p.Description, p)
        Next
        Me.cmbProgramme.Initialize(programmes)

        'Chargement des types d'informations à afficher
        Dim typesInfoAffiche As New TypeInfoAfficheComboItemCollection()
        typesInfoAffiche.Add(TypeInfoAffiche.DateMajOk, "Date de dernière MAJ")
        typesInfoAffiche.Add(TypeInfoAffiche.TempsExecution, "Temps de chargement")
        typesInfoAffiche.Add(TypeInfoAffiche.NombreEnregristrement, "Nb enregistrements")
        ' The combo values are TypeInfoAffiche members; MajPanels reads SelectedValue as an
        ' Integer and converts it back to the enum.
        Me.cmbInfoAffiche.Initialize(typesInfoAffiche)

        TaskIcon.Text = "MAJ_IC"
        ' Btn_MAJ_Click swaps this icon for the updating icon and restores this one in its Finally
        ' block.
        TaskIcon.Icon = My.Resources.majic_main

        ' The user, profile and rights buttons need IsVelbeTro. Admin mode is also open to users
        ' granted write on MODE_ADMIN.
        btnGestionUsers.Enabled = Us IsNot Nothing AndAlso Us.IsVelbeTro
        btnGestionProfils.Enabled = Us IsNot Nothing AndAlso Us.IsVelbeTro
        btnSyncTypeDroits.Enabled = Us IsNot Nothing AndAlso Us.IsVelbeTro
        ' Btn_MAJ_Click saves this enabled state before a run and restores it afterwards, so the
        ' rights check made here keeps its effect.
        Ck_ModeAdmin.Enabled = Us IsNot Nothing AndAlso (Us.IsGranted("MODE_ADMIN", TypeAutorisation.Write) Or Us.IsVelbeTro)

    End Sub
    '---------------------------------------------------------------------------------------
    Private Sub For_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing

        ' Cancelling while an update runs keeps the loader and its event handlers from acting on a
        ' form that is closing.
        If _BMajRunning Then
            e.Cancel = True
            Exit Sub
        End If

        If e.CloseReason = CloseReason.None Then
            e.Cancel = True
            Exit Sub
        End If

        MessageLogger.Logger(GallaTor.Common.LogMode.Debug, "Fermeture de FenetrePrincipale")
        ' Hides the tray icon so it does not stay in the notification area after the window
        ' closes.
        TaskIcon.Visible = False
    End Sub
    '---------------------------------------------------------------------------------------
    Private Sub FenetrePrincipale_Move(sender As Object, e As EventArgs) Handles Me.Move
        'Si la form est à l'état minimisée ==> cacher la form
        If Me.WindowState = FormWindowState.Minimized Then Me.Hide()
    End Sub

#End Region


#Region "Code partagé"
    Private Sub btnProccessSqlFile_Click(sender As Object, e As EventArgs) Handles btnProccessSqlFile.Click
        ' Using disposes the modal dialog as soon as it is closed.
        Using f As New Lordaren.Elevage.Winforms.Krypton.Forms.MajIC.ProcessSqlFile
            f.ShowDialog(InitialFormPosition.CenterScreen, Me)
        End Using
    End Sub

#End Region

#Region "Gestion des Boutons (Lancement de traitement et fermer)"
    '---------------------------------------------------------------------------------------
    '| Sous       :  Btn_MAJ_Click                                                         |
    '| But        :  Lancement de la mise à jour des tables à partir de l'infocentre      |
    '| Evènement  :  Button MAJ                                                            |
    '---------------------------------------------------------------------------------------
    Private Sub Btn_MAJ_Click(sender As Object, e As EventArgs) Handles Btn_MAJ.Click

        ' Set before the Try so that the Finally block always clears it, even when TraitementMaj
        ' throws, and the form can be closed again.
        _BMajRunning = True

        MessageLogger.Logger(GallaTor.Common.LogMode.Trace, "TRAITEMENT DE MISE A JOUR DES TABLES")

        ' Captured before the button is disabled, so the Finally block restores the rights-based
        ' state from For_Load instead of enabling admin mode for everyone.
        Dim modeAdminEnabled As Boolean = Ck_ModeAdmin.Enabled
        Try

        Btn_MAJ.Enabled = False
        multiSel_Elements.Enabled = False
        Btn_Quitter.Enabled = False
        Ck_ModeAdmin.Enabled = False
        Me.cmbProgramme.ListeEnabled = False
        Me.cmbInfoAffiche.ListeEnabled = False

        'Initialisation de tous les CheckBox
        For Each m As Panel In Me._CtlMainPanel.Controls
            For Each c As MajICPanel In m.Controls
                ' Disabling each element's checkbox freezes the selection for the whole run.
                c?.SetCheckBoxEnable(False)
            Next
        Next

        'Initialisation de l'icône
        TaskIcon.Icon = My.Resources.majic_updating
        ' The status image is taken from ImgList by its key "DatabaseWorking".
        lblStatus.Image = ImgList.Images("DatabaseWorking")
        lblStatus.Text = " Démarrage de la mise à jour ..."
        ' DoEvents lets the new icon and status text paint before TraitementMaj takes over the UI
        ' thread.
        Application.DoEvents()

        ' Assigning a fresh loader to the WithEvents field attaches the ProcessIC_* handlers,
        ' which update the tray text, the status label and each element's checkbox during the run.
        Me._ProcessIC = New Lordaren.Elevage.Process.MajIC.InfocentreLoader
        ' Only program "DI" is processed, which matches the Btn_MAJ enabling rule in
        ' cmbProgramme_ValueChanged.
        Me._ProcessIC.TraitementMaj("DI")

        Finally
        'Re-Initialisation de l'icône
        TaskIcon.Icon = My.Resources.majic_main
        lblStatus.Image = Nothing
        lblStatus.Text = String.Empty
        Application.DoEvents()

        'ReInitialisation de tous les CheckBox
        For Each m As Panel In Me._CtlMainPanel.Controls
            For Each c As MajICPanel In m.Controls
                ' Re-enables every checkbox, including those that the Finished and Error handlers
                ' disabled during the run.
                c?.SetCheckBoxEnable(True)
            Next
        Next
        Btn_MAJ.Enabled = True
        multiSel_Elements.Enabled = True
        Btn_Quitter.Enabled = True
        ' Restores the value captured before the run rather than a plain True.
        Ck_ModeAdmin.Enabled = modeAdminEnabled
        Me.cmbProgramme.ListeEnabled = True
        Me.cmbInfoAffiche.ListeEnabled = True

        ' Cleared last, once all controls are restored, so closing is allowed again.
        _BMajRunning = False
        End Try

    End Sub

    Private Sub btnGestionUsers_Click(sender As Object, e As EventArgs) Handles btnGestionUsers.Click
        Using f As New Lordaren.Winforms.Krypton.Forms.Security.GestionUsers
            f.ShowDialog(InitialFormPosition.CenterScreen, Me)
        End Using
    End Sub

    Private Sub btnGestionProfils_Click(sender As Object, e As EventArgs) Handles btnGestionProfils.Click
        Using f As New Lordaren.Winforms.Krypton.Forms.Security.GestionProfils
            f.ShowDialog(InitialFormPosition.CenterScreen, Me)
        End Using
    End Sub

    Private Sub btnSyncTypeDroits_Click(sender As Object, e As EventArgs) Handles btnSyncTypeDroits.Click

        ' DirectCast requires CurrentUser to be a LordarenUser and throws otherwise, unlike the
        ' TryCast in For_Load.
        Dim du As BaseTypeDroitUpdater = New MajICDroitUpdater(DirectCast(Me.CurrentUser, LordarenUser))
        ' UpdateDB returns True on success, and its result alone decides which message is shown.
        If du.UpdateDB() Then
            UI.Core.UserMessage.MessageInformation("Synchronisation terminée.",
                                                   "Les types de droits définis pour ce logiciel ont été synchronisés avec la base de données.")
        Else
            UI.Core.UserMessage.MessageCritical("Synchronisation en erreur.",
                                                "Les types de droits définis pour ce logiciel n'ont pas été synchronisés avec la base de données car une erreur s'est produite dans le processus de mise à jour.")

        End If

    End Sub

    '---------------------------------------------------------------------------------------
    '| Sous       :  Btn_Quitter_Click                                                     |
    '| But        :  Quitter le prog                                                       |
    '| Evènement  :  Click sur Btn_Quitter                                                 |
    '---------------------------------------------------------------------------------------
    Private Sub Btn_Quitter_Click(sender As Object, e As EventArgs) Handles Btn_Quitter.Click
        'Etape1 : Purge elements majic encours (Table ProgRapideDI)
        Dim programmations As ProgrammationCollection
        ' Loads the "DI" programmations of the current user before the window closes.
        programmations = Elevage.Objets.MajIC.ProgrammationCollection.Load("DI", Me.CurrentUser.NomUtilisateur, False)
        ' A Nothing or empty collection skips the purge, and the window still closes.
        If Not programmations Is Nothing Then
            If programmations.Count > 0 Then
                ' Walks from the last index down to 0; each item is marked deleted and then saved,
                ' which writes the deletion to the database.
                For i = programmations.Count - 1 To 0 Step -1
                    programmations(i).Delete()
                    programmations(i).SaveToDatabase()
                Next
            End If
        End If
        ' Close still passes through For_FormClosing, which cancels it while an update is running.
        Me.Close()
    End Sub
#End Region

#End Region

#Region "GESTION DES CONTROLES"

#Region "Gestion création/maj contrôles"
    Private Sub BuildForm()
        MessageLogger.Logger(GallaTor.Common.LogMode.Debug, "Construction de PRINC")

        'Creation du panel principal => pas utile, sauf pour isoler Panel_Main

        _CtlMainPanel = New Panel
        ' Fixed geometry of 920 x 560 px; AutoScroll adds scroll bars if the cells ever go past
        ' it.
        With _CtlMainPanel
            ' This name is the prefix of every main cell name and the key MajPanels uses to find
            ' the panel.
            .Name = "PanelBox_Main"
            .Top = 35
            .Left = 7
            .Height = 560
            .Width = 920
            .AutoScroll = True
            .BackColor = Color.FromArgb(240, 240, 240)
            .BorderStyle = BorderStyle.Fixed3D
        End With

        'Ajout du panel principal à la fenêtre
        Me.Controls.Add(_CtlMainPanel)

        'Création des contrôles panels permettant de ranger les élements de type titre ou fichier
        BuildPanels(_CtlMainPanel, _NB_LIGNES_PANEL, _NB_COLONNES_PANEL)

        'Création des contrôles nécessaires pour le mode administrateur
        BuildAdminPanels(_CtlMainPanel)

        'Création des contrôles des éléments dans les panels
        multiSel_Elements.LinkedElementsCount = 0
        ' One MajICPanel is created per loaded Element, and the count is kept in
        ' multiSel_Elements.LinkedElementsCount.
        For Each e As Element In ElementCollection.Load
            CreationControle(_CtlMainPanel, e)
            multiSel_Elements.LinkedElementsCount += 1
        Next

        ' The window is 560 + 192 = 752 px high and 920 + 30 = 950 px wide, which leaves room for
        ' the admin strip placed at Top 50 + 560 = 610.
        Me.Height = _CtlMainPanel.Height + 192
        Me.Width = _CtlMainPanel.Width + 30
    End Sub
    '---------------------------------------------------------------------------------------
    Private Sub CreationControle(ByRef ParentPanel As Panel, Elt As Element)
        Dim p As Panel = ParentPanel.Controls.Item("{0}_{1}_{2}".ToFormatInvariant(ParentPanel.Name, Elt.NumColonne.ToNumberString, Elt.NumLigne.ToNumberString))
        'Création et ajout du MajICPanel contenant l'élément décrit par Elt
        Dim mip As New MajICPanel(Elt.NumColonne, Elt.NumLigne) With {.CurrentElement = Elt}
        p.Controls.Add(mip)

        ' MouseDown starts a drag in admin mode and DoubleClick opens the editor; admin templates
        ' get only the MouseDown handler.
        AddHandler mip.MouseDown, AddressOf Element_MouseDown
        AddHandler mip.DoubleClick, AddressOf Element_DoubleClick
    End Sub

#End Region

    Private Sub MajPanels()
        ' Pushes the selected program and information type to every MajICPanel so they all show
        ' the same kind of data.
        Dim programme As RefProgramme = Me.cmbProgramme.SelectedModel
        ' SelectedValue is read as an Integer and converted back to TypeInfoAffiche.
        Dim typeInfoAffiche As TypeInfoAffiche = CType(Me.cmbInfoAffiche.SelectedValue, Integer)
        ' The main panel is found by its Name, and non-Panel children and non-MajICPanel controls
        ' are skipped by the TypeOf checks.
        For Each p As Control In Me.Controls.Item("PanelBox_Main").Controls
            If TypeOf p Is Panel Then
                For Each mip As Object In p.Controls
                    If TypeOf mip Is MajICPanel Then
                        With CType(mip, MajICPanel)
                            .ProgrammeAffiche = programme
                            .InfoAffichee = typeInfoAffiche
                        End With
                    End If
                Next
            End If
        Next
    End Sub

#Region "Gestion panels admin"
    Private Sub BuildAdminPanels(mainPanel As Panel)

        _CtlAdminPanel = New Panel
        With _CtlAdminPanel
            .Name = "PanelBox_Admin"
            ' Placed 50 px below the main panel's height: 50 + 560 = 610.
            .Top = 50 + mainPanel.Height
            .Left = 7
            .Height = 30
            ' 470 px holds three 150 px columns: the third cell starts at Left 302 and ends at
            ' 439.
            .Width = 470
            .AutoScroll = False
            .BackColor = Color.FromArgb(240, 240, 240)
            .BorderStyle = BorderStyle.Fixed3D
            ' Hidden until Ck_ModeAdmin_CheckedChanged shows it.
            .Visible = False
        End With

        'Ajout du panel admin à la fenêtre
        Me.Controls.Add(_CtlAdminPanel)

        'Création des contrôles panels permettant de ranger les élements de type titre ou fichier
        BuildPanels(_CtlAdminPanel, 1, 3)

        Dim emptyParentPanel As Panel, pml As MajICPanel
        ' Cell 1 holds a blank Fichier template, cell 2 a blank Titre template, and cell 3 the
        ' delete label; BuildPanels gave cell 3 the Delete_* drag handlers.
        emptyParentPanel = _CtlAdminPanel.Controls.Item(_CtlAdminPanel.Name & "_1_1")
        pml = New MajICPanel(1, 1)
        pml.ResetToFichier()
        ' Templates get no DoubleClick handler, so they cannot be opened in the element editor.
        AddHandler pml.MouseDown, AddressOf Element_MouseDown
        emptyParentPanel.Controls.Add(pml)

        emptyParentPanel = _CtlAdminPanel.Controls.Item(_CtlAdminPanel.Name & "_2_1")
        pml = New MajICPanel(2, 1)
        pml.ResetToTitre()
        AddHandler pml.MouseDown, AddressOf Element_MouseDown
        emptyParentPanel.Controls.Add(pml)

        emptyParentPanel = _CtlAdminPanel.Controls.Item(_CtlAdminPanel.Name & "_3_1")
        Dim l As New Label
        With l
            ' The Delete_* handlers find the label by this Name.
            .Name = "Lbl_Suppression"
            .Text = ">> SUPPRESSION <<"
            .TextAlign = ContentAlignment.MiddleCenter
            .ForeColor = Color.Red
            .Font = New Font(.Font.FontFamily, 8, FontStyle.Bold, GraphicsUnit.Point)
            .Top = 1
            .Left = 1
            .Height = 20
            ' 135 px fits inside the 137 px cell.
            .Width = 135
        End With
        emptyParentPanel.Controls.Add(l)

    End Sub
#End Region

#Region "Gestion Panels en général"
    '---------------------------------------------------------------------------------------
    Private Sub BuildPanels(ByRef ParentPanel As Panel, maxLigne As Byte, maxCol As Byte)
        ' Creates maxCol x maxLigne empty drop cells inside ParentPanel, each named, placed and
        ' tagged with its own column and line.
        Dim PropPanel As Panel

        'Déclaration d'une structure d'information de panel ==> fournie dans l'Action du Tag
        Dim MyPanelInfo As PanelInfo

        'Création des contrôles de type panel
        For indCol As Byte = 1 To maxCol
            ' Columns form the outer loop and lines the inner one; both count from 1, so the first
            ' cell is "_1_1".
            For indLgn As Byte = 1 To maxLigne
                ' PanelInfo is a structure, so putting it in Tag stores a boxed copy; reusing one
                ' variable across iterations does not make cells share a value.
                MyPanelInfo.NumLigne = indLgn
                MyPanelInfo.NumColonne = indCol
                'Création de panels placés les uns en dessous des autres ==> uniquement fonctionnels
                'pour les éléments lignés (titre ou champ)
                '    Panel1
                '    Panel2
                '    Panel3
                'Et stockage du numéro de la ligne dans le Tag comme information supplémentaire
                PropPanel = New Panel
                With PropPanel
                    .Name = ParentPanel.Name & "_" & indCol.ToNumberString & "_" & indLgn.ToNumberString
                    .Top = ((indLgn - 1) * 25) + 2
                    .Left = ((indCol - 1) * 150) + 2
                    .Height = _NB_LIGNES_PANEL
                    .Width = 137
                    .BorderStyle = BorderStyle.None
                    ' AllowDrop is needed for the cell to receive any of the drag events wired
                    ' below.
                    .AllowDrop = True
                    .Tag = MyPanelInfo
                End With
                ParentPanel.Controls.Add(PropPanel)

                'Si ce n'est pas le panel principal, on intègre des fonctionnalités différentes pour le panel spécifique DELETE
                If (ParentPanel.Name <> _CtlMainPanel.Name) And (indLgn = 1) And (indCol = 3) Then
                    'Gestion des évènement Drag'n Drop pour le panel de suppression
                    AddHandler PropPanel.DragEnter, AddressOf Delete_DragEnter
                    AddHandler PropPanel.DragOver, AddressOf Delete_DragOver
                    AddHandler PropPanel.DragLeave, AddressOf Delete_DragLeave
                    AddHandler PropPanel.DragDrop, AddressOf Delete_DragDrop
                Else
                    'Gestion des évènement Drag'n Drop pour les éléments lignés (titre ou champ)
                    AddHandler PropPanel.DragEnter, AddressOf Element_DragEnter
                    ' Every other cell accepts moved or copied elements through the Element_*
                    ' handlers.
                    AddHandler PropPanel.DragOver, AddressOf Element_DragOver
                    AddHandler PropPanel.DragLeave, AddressOf Element_DragLeave
                    AddHandler PropPanel.DragDrop, AddressOf Element_DragDrop
                End If
            Next
        Next
    End Sub
#End Region

#End Region


#Region "MAJ IC"

#Region "Divers"
    '---------------------------------------------------------------------------------------
    Private Function GiveMajIcPanel(elem As Element) As MajICPanel
        Dim pnlName As String

        ' Rebuilds the cell name from the element's column and line, the same format
        ' CreationControle uses.
        pnlName = "{0}_{1}_{2}".ToFormatInvariant(_CtlMainPanel.Name, elem.NumColonne, elem.NumLigne)
        ' Takes the cell's first child; TryCast returns Nothing when that child is not a
        ' MajICPanel, and the callers check for it.
        Return TryCast(CType(_CtlMainPanel.Controls.Item(pnlName), Panel).Controls.Item(0), MajICPanel)
    End Function

#End Region

#Region "Fonction libre pour manipulations et gestionds des typesObjet MajIc"
    '---------------------------------------------------------------------------------------
    Private Sub Ck_ModeAdmin_CheckedChanged(sender As Object, e As EventArgs) Handles Ck_ModeAdmin.CheckedChanged
        ' Admin mode hides selection, update and program choice and shows the admin strip;
        ' cmbInfoAffiche stays visible in both modes.
        multiSel_Elements.Visible = Not Ck_ModeAdmin.Checked
        Btn_MAJ.Visible = Not Ck_ModeAdmin.Checked
        cmbProgramme.Visible = Not Ck_ModeAdmin.Checked
        _CtlAdminPanel.Visible = Ck_ModeAdmin.Checked
    End Sub
    Private Sub Element_DoubleClick(sender As Object, e As EventArgs)
        Dim myMIP As MajICPanel = TryCast(sender, MajICPanel)
        If myMIP IsNot Nothing Then
            ' The editor is told whether admin mode is on, and ElementUpdated lets this form
            ' reload the edited panel.
            Dim fMajElement As New MajElement(Ck_ModeAdmin.Checked)
            AddHandler fMajElement.ElementUpdated, AddressOf fMajElement_ElementUpdated
            fMajElement.LoadElement(myMIP.CurrentElement, ModeMajObjet.Modification)
            fMajElement.ShowDialog(InitialFormPosition.ScreenCenter, Me)
            ' The dialog is disposed after its modal run, and the handler is then detached.
            fMajElement.Dispose()
            RemoveHandler fMajElement.ElementUpdated, AddressOf fMajElement_ElementUpdated
        End If
    End Sub

    Private Sub fMajElement_ElementUpdated(sender As Object, e As ElementUpdatedEventArgs)
        ' Only a Modification reloads anything; the panel is found from the element's column and
        ' line.
        If e.Action = ActionRealiseSurObjet.Modification Then
            Dim myMIP = GiveMajIcPanel(e.CurrentElement)
            myMIP?.ReloadElement()
        End If
    End Sub
#End Region

#Region "Déplacement/Suppression Elément"
    '---------------------------------------------------------------------------------------
    Private Sub Element_MouseDown(sender As Object, e As MouseEventArgs)

        'GERE LE DELAI ENTRE 2 CLICKS QUI COMPTE POUR 1 DOUBLE CLICK (Et non 2 simples clicks qui declenchent le drag'n drop
        If (Ck_ModeAdmin.Checked AndAlso e.Clicks <= 1) Then
            ' The sender is assigned to a MajICPanel without a cast, which works because this code
            ' relies on implicit conversion.
            Dim ctlMain As MajICPanel = sender
            Dim pnlParent As Panel = ctlMain.Parent


            ' An element whose cell sits in the main panel is dragged with Move and its cell name
            ' as data; a template in the admin strip is dragged with Copy.
            If pnlParent.Parent.Name = _CtlMainPanel.Name Then
                ' DoDragDrop blocks until the drop ends, so Element_DragDrop or Delete_DragDrop
                ' runs before this call returns.
                ctlMain.DoDragDrop(pnlParent.Name, DragDropEffects.Move)
            Else
                'Si le controle principal Mainpanel_Element est deplacé dans un Adminpanel alors
                'on ajoute un nouveau contrôle MainPanel_Element pour assurer la fonction de copie
                'vers Adminpanel
                If ctlMain.CurrentElement.TypePanel = TypePanel.Fichier Then
                    ' The template is reset to the same kind it had, Fichier or Titre, before the
                    ' drag starts.
                    ctlMain.ResetToFichier()
                Else
                    ctlMain.ResetToTitre()
                End If
                ctlMain.DoDragDrop(pnlParent.Name, DragDropEffects.Copy)
            End If
        End If
    End Sub
    Private Sub Element_DragEnter(sender As Object, e As DragEventArgs)
        Dim destPanel As Panel = CType(sender, Panel)
        ' Only an empty cell accepts a drop; an occupied cell shows the no-drop cursor for both
        ' moves and copies.
        e.Effect = If(destPanel.Controls.Count = 0, DragDropEffects.Copy Or DragDropEffects.Move, DragDropEffects.None)
    End Sub
    Private Sub Element_DragLeave(sender As Object, e As EventArgs)
        Dim pnl As Panel = TryCast(sender, Panel)
        ' Removes the highlight by taking the parent's background colour back.
        If pnl IsNot Nothing Then pnl.BackColor = pnl.Parent.BackColor
    End Sub
    Private Sub Element_DragOver(sender As Object, e As DragEventArgs)
        Dim destPanel As Panel = CType(sender, Panel)
        ' AllowedEffect is the effect offered by Element_MouseDown: Move from the main grid shows
        ' amber (255,226,128), and Copy from a template shows green (150,255,150).
        If destPanel.Controls.Count = 0 Then destPanel.BackColor = If(e.AllowedEffect = DragDropEffects.Move,
                                                                      Color.FromArgb(255, 226, 128),
                                                                      Color.FromArgb(150, 255, 150))
    End Sub
    Private Sub Element_DragDrop(sender As Object, e As DragEventArgs)
        Dim srcParentPanel As Panel
        Dim srcParentName As String
        Dim srcMain As MajICPanel
        Dim srcElem As Element

        Dim destPanel As Panel = CType(sender, Panel)
        Dim addInfo As Object = destPanel.Tag
        Dim destPanelInfo As PanelInfo = If(addInfo Is Nothing, New PanelInfo, CType(addInfo, PanelInfo))

        'Récupération de des 2 panels Source et Destination
        srcParentName = e.Data.GetData(DataFormats.Text).ToString
        ' AllowedEffect tells where the drag came from: Copy means an admin template and Move
        ' means a main-grid cell, so the data string names a cell in that panel.
        Select Case e.AllowedEffect
            Case DragDropEffects.Copy
                'Récupération de l'élément dans le panel Admin, le controle Main Element et
                'construction de l'élément main element
                srcParentPanel = _CtlAdminPanel.Controls(srcParentName)
                ' The template's CurrentElement is given the target position and saved, which
                ' creates the element in the database.
                srcMain = CType(srcParentPanel.Controls(0), MajICPanel)
                srcElem = srcMain.CurrentElement
                srcElem.NumColonne = destPanelInfo.NumColonne
                srcElem.NumLigne = destPanelInfo.NumLigne
                srcElem.SaveToDatabase()
                'On recharge le nouvel élément
                srcElem = Element.Load(srcElem.IdElement)
                CreationControle(_CtlMainPanel, srcElem)
            Case DragDropEffects.Move
                'Récupération de l'élément dans le panel principal, le controle Main Element et
                'construction de l'élément main element
                srcParentPanel = _CtlMainPanel.Controls(srcParentName)
                srcMain = CType(srcParentPanel.Controls(0), MajICPanel)
                srcElem = srcMain.CurrentElement
                srcElem.NumColonne = destPanelInfo.NumColonne
                srcElem.NumLigne = destPanelInfo.NumLigne
                ' Save persists the new column and line; adding the control to the target cell
                ' takes it out of its old cell, which becomes empty and accepts drops again.
                srcMain.Save()
                destPanel.Controls.Add(srcMain)
        End Select


        ' Removes the drag highlight from the target cell.
        destPanel.BackColor = _CtlMainPanel.BackColor
    End Sub

    Private Sub Delete_DragEnter(sender As Object, e As DragEventArgs)
        ' Templates, offered as Copy, are refused; only elements dragged from the main grid,
        ' offered as Move, can be dropped here.
        e.Effect = If(e.AllowedEffect = DragDropEffects.Copy, DragDropEffects.None, DragDropEffects.Move)
    End Sub
    Private Sub Delete_DragOver(sender As Object, e As DragEventArgs)
        Dim pnl As Panel
        pnl = CType(sender, Panel)
        ' The label turns red on white only for a Move, the only effect Delete_DragEnter accepts.
        If e.AllowedEffect = DragDropEffects.Move Then
            With CType(pnl.Controls("Lbl_Suppression"), Label)
                .BackColor = Color.FromArgb(255, 100, 100)
                .ForeColor = Color.White
            End With
        End If
    End Sub
    Private Sub Delete_DragLeave(sender As Object, e As EventArgs)
        Dim pnl As Panel
        pnl = TryCast(sender, Panel)
        If Not pnl Is Nothing Then
            With CType(pnl.Controls("Lbl_Suppression"), Label)
                ' Restores the label's normal look when the drag leaves without a drop.
                .BackColor = pnl.Parent.BackColor
                .ForeColor = Color.Red
            End With
        End If
    End Sub
    ''' <summary>
    ''' Only main-grid elements arrive here, so the source cell is looked up in _CtlMainPanel by the
    ''' name carried in the drag data.
    ''' </summary>
    Private Sub Delete_DragDrop(sender As Object, e As DragEventArgs)
        Dim srcParentName As String
        Dim srcMainPanel As Panel
        Dim srcMain As MajICPanel
        Dim srcElem As Element
        Dim destPanel As Panel = CType(sender, Panel)

        'Récupération de des 2 panels Source et Destination
        srcParentName = e.Data.GetData(DataFormats.Text).ToString

        'Récupération de l'élément dans le panel principal, le controle Main Element et
        'construction de l'élément main element
        srcMainPanel = _CtlMainPanel.Controls(srcParentName)
        srcMain = CType(srcMainPanel.Controls(0), MajICPanel)

        'Suppression de l'élément de la base de données
        srcElem = srcMain.CurrentElement.Copy
        ' Delete and SaveToDatabase act on a copy; the control is disposed and its cell cleared
        ' only when both return True, otherwise the element stays on the grid.
        If srcElem.Delete Then
            If srcElem.SaveToDatabase() Then
                srcMain.Dispose()
                srcMainPanel.Controls.Clear()
            End If
        End If

        'Retour visuel => EXPERIMENTAL
        destPanel.Controls("Lbl_Suppression").ForeColor = Color.Red
        ' Restores the label whether or not the deletion succeeded.
        destPanel.Controls("Lbl_Suppression").BackColor = destPanel.Parent.BackColor
    End Sub

#End Region

#Region "Elements de lancement de MAJ IC"
    '---------------------------------------------------------------------------------------

    Private Sub ProcessIC_ElementMAJIntialize(sender As Object, e As Elevage.Process.MajIC.ElementEventArgs) Handles _ProcessIC.ElementMajIntialize
        ' Elements with no panel on the grid are skipped; otherwise the status text is updated and
        ' the checkbox turns indeterminate while the element is prepared.
        Dim p As MajICPanel = GiveMajIcPanel(e.Element)
        If p IsNot Nothing Then
            Dim st = "Initialisation du traitement de l'élément '{0}' ...".ToFormatInvariant(e.Element.Titre)
            TaskIcon.Text = st
            lblStatus.Text = " " & st
            p.SetCheckBoxStateToIndeterminate()
            Application.DoEvents()
        End If
    End Sub

    Private Sub ProcessIC_ElementMAJStarted(sender As Object, e As Elevage.Process.MajIC.ElementEventArgs) Handles _ProcessIC.ElementMajStarted
        ' Needs no panel lookup, since only the tray text and status label change.
        Dim st As String = "Mise à jour de l'élément [{0}] en cours ...".ToFormatInvariant(e.Element.Titre)
        TaskIcon.Text = st
        lblStatus.Text = " " & st
        Application.DoEvents()
    End Sub

    Private Sub ProcessIC_ElementMAJFinished(sender As Object, e As Elevage.Process.MajIC.ElementEventArgs) Handles _ProcessIC.ElementMajFinished
        Dim p As MajICPanel = GiveMajIcPanel(e.Element)
        If p IsNot Nothing Then
            Dim st As String = "Mise à jour de la l'élément '{0}' terminée !".ToFormatInvariant(e.Element.Titre)
            TaskIcon.Text = st
            lblStatus.Text = " " & st
            ' A finished element is unchecked and disabled so it cannot be chosen again during
            ' this run; the Finally block of Btn_MAJ_Click enables it again.
            p.SetCheckBoxChecked(False)
            p.SetCheckBoxEnable(False)
            Application.DoEvents()
        End If
    End Sub
    Private Sub ProcessIC_ElementMAJError(sender As Object, e As Elevage.Process.MajIC.ElementEventArgs) Handles _ProcessIC.ElementMajError
        Dim p As MajICPanel = GiveMajIcPanel(e.Element)
        If p IsNot Nothing Then
            ' An error leaves the checkbox in the same state as a success; only the status message
            ' differs.
            Dim st As String = "Mise à jour de la l'élément '{0}' en erreur !".ToFormatInvariant(e.Element.Titre)
            TaskIcon.Text = st
            lblStatus.Text = " " & st
            p.SetCheckBoxChecked(False)
            p.SetCheckBoxEnable(False)
            Application.DoEvents()
        End If
    End Sub

    Private Sub ProcessIC_TraitementMAJStarted(sender As Object, e As Elevage.Process.MajIC.RefProgrammeEventArgs) Handles _ProcessIC.TraitementMajStarted
        ' Each ProcessIC handler calls DoEvents so its text paints while the update still holds
        ' the UI thread.
        TaskIcon.Text = "Démarrage du traitement de mise à jour ..."
        lblStatus.Text = " Démarrage du traitement de mise à jour ..."
        Application.DoEvents()

    End Sub
    Private Sub ProcessIC_TraitementMAJFinished(sender As Object, e As Elevage.Process.MajIC.LoadInfocentreFinishedEventArgs) Handles _ProcessIC.TraitementMajFinished
        TaskIcon.Text = "Traitement de mise à jour terminé !"
        lblStatus.Text = " Traitement de mise à jour terminé !"
        Application.DoEvents()
    End Sub

#End Region

#End Region


#Region "Gestion des composants de la barre d'icone"

#Region "Actions de sélection de programme & type d'informations à afficher"
    '---------------------------------------------------------------------------------------
    Private Sub cmbProgramme_ValueChanged(sender As Object, e As EventArgs) Handles cmbProgramme.ValueChanged
        Dim prog As RefProgramme = DirectCast(Me.cmbProgramme.SelectedModel, RefProgramme)
        'Pour l'instant on n'autorise uniquement le travail sur le programme DI
        Me.Btn_MAJ.Enabled = (prog IsNot Nothing AndAlso prog.IdProgramme = "DI")

        ' Every program change pushes the new program to all element panels.
        MajPanels()
    End Sub

    Private Sub cmbInfoAffiche_ValueChanged(sender As Object, e As EventArgs) Handles cmbInfoAffiche.ValueChanged
        ' Every change of the information type pushes the new type to all element panels.
        MajPanels()
    End Sub

#End Region

#Region "Gestion des actions de Tout Sel/Desel"
    '---------------------------------------------------------------------------------------
    Private Sub multiSel_Elements_SelectAll(sender As Object, e As EventArgs) Handles multiSel_Elements.SelectAll
        MessageLogger.Logger(GallaTor.Common.LogMode.Debug, "Click sur <SelectionTout>")
        ' Checks the checkbox of every element in the main grid.
        For Each m As Panel In Me._CtlMainPanel.Controls
            For Each c As MajICPanel In m.Controls
                c?.SetCheckBoxChecked(True)
            Next
        Next
    End Sub
    Private Sub multiSel_Elements_SelectNone(sender As Object, e As EventArgs) Handles multiSel_Elements.SelectNone
        MessageLogger.Logger(GallaTor.Common.LogMode.Debug, "Click sur <DeselectionTout>")
        ' Unchecks the checkbox of every element in the main grid.
        For Each m As Panel In Me._CtlMainPanel.Controls
            For Each c As MajICPanel In m.Controls
                c?.SetCheckBoxChecked(False)
            Next
        Next
    End Sub

#End Region

#Region "Gestion de la TaskBarIcon"
    '---------------------------------------------------------------------------------------
    '| Sous       :  TaskIcon_MouseDoubleClick                                             |
    '| But        :  Lancement de la Form sur MAJBarMenu_Open                              |
    '| Evènement  :  DoubleClick sur TaskIcon                                              |
    '---------------------------------------------------------------------------------------
    Private Sub TaskIcon_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles TaskIcon.MouseDoubleClick

        ' The Move handler hides the window when it is minimized; double-clicking the tray icon
        ' shows it again and returns it to normal size.
        If Me.WindowState = FormWindowState.Minimized Then
            Show()
            Me.WindowState = FormWindowState.Normal
        End If
        Me.Activate()
        Me.Focus()
    End Sub

#End Region

#End Region

    '---------------------------------------------------------------------------------------
    Private Sub LblStatut_NomUtilisateur_DoubleClick(sender As Object, e As EventArgs) Handles LblStatut_NomUtilisateur.DoubleClick
        ' Double-clicking the user label opens the user information message.
        Me.cmpUserInfo.ShowMessageUserInformation()
    End Sub

    ''' <summary>
    ''' Disposes the two container panels created in code, after the base class has run its own
    ''' disposal.
    ''' </summary>
    Protected Overrides Sub AdditionnalDispose(disposing As Boolean)
        MyBase.AdditionnalDispose(disposing)
        If disposing Then
            If _CtlMainPanel IsNot Nothing Then _CtlMainPanel.Dispose()
            If _CtlAdminPanel IsNot Nothing Then _CtlAdminPanel.Dispose()
        End If
    End Sub
End Class
End Namespace
