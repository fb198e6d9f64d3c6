Imports System.ComponentModel
Imports GallaTor.Winforms
Imports GallaTor.Winforms.Krypton.Controls
Imports ComponentFactory.Krypton.Toolkit

Namespace Forms.Security
  <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
  Partial Public NotInheritable Class GestionProfils
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
      If disposing AndAlso components IsNot Nothing Then
        components.Dispose()
      End If
      MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <DebuggerStepThrough()>
    Private Sub InitializeComponent()
      Me.components = New System.ComponentModel.Container()
      Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GestionProfils))
      Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
      Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
      Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
      Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
      Me.Btn_Fermer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
      Me.btnSuppr = New ComponentFactory.Krypton.Toolkit.KryptonButton()
      Me.dGrid_Profils = New GallaTor.Winforms.Krypton.Controls.DataGridView()
      Me.col_NomProfil = New System.Windows.Forms.DataGridViewTextBoxColumn()
      Me.Col_Description = New System.Windows.Forms.DataGridViewTextBoxColumn()
      Me.col_NombreDroits = New System.Windows.Forms.DataGridViewTextBoxColumn()
      Me.col_NombreUtilisateurs = New System.Windows.Forms.DataGridViewTextBoxColumn()
      Me.KryptonGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
      Me.btnModifUsers = New ComponentFactory.Krypton.Toolkit.KryptonButton()
      Me.btnModifDroit = New ComponentFactory.Krypton.Toolkit.KryptonButton()
      Me.btnNew = New ComponentFactory.Krypton.Toolkit.KryptonButton()
      Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
      Me.dBindProfils = New System.Windows.Forms.BindingSource(Me.components)
      Me.txtNomApplication = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
      CType(Me.dGrid_Profils, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.KryptonGroup1.Panel.SuspendLayout()
      Me.KryptonGroup1.SuspendLayout()
      CType(Me.dBindProfils, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.txtNomApplication, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.SuspendLayout()
      '
      'Btn_Fermer
      '
      Me.Btn_Fermer.Anchor = System.Windows.Forms.AnchorStyles.Bottom
      Me.Btn_Fermer.Location = New System.Drawing.Point(332, 294)
      Me.Btn_Fermer.Name = "Btn_Fermer"
      Me.Btn_Fermer.Size = New System.Drawing.Size(70, 25)
      Me.Btn_Fermer.TabIndex = 7
      Me.Btn_Fermer.Values.Image = CType(resources.GetObject("Btn_Fermer.Values.Image"), System.Drawing.Image)
      Me.Btn_Fermer.Values.Text = "Fermer"
      '
      'btnSuppr
      '
      Me.btnSuppr.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.btnSuppr.Location = New System.Drawing.Point(580, 263)
      Me.btnSuppr.Name = "btnSuppr"
      Me.btnSuppr.Size = New System.Drawing.Size(149, 25)
      Me.btnSuppr.TabIndex = 6
      Me.btnSuppr.Values.Image = CType(resources.GetObject("btnSuppr.Values.Image"), System.Drawing.Image)
      Me.btnSuppr.Values.Text = "Supprimer ce profil"
      '
      'dGrid_Profils
      '
      Me.dGrid_Profils.AllowUserToAddRows = False
      Me.dGrid_Profils.AllowUserToDeleteRows = False
      Me.dGrid_Profils.AllowUserToResizeRows = False
      DataGridViewCellStyle1.BackColor = System.Drawing.Color.White
      DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(198, Byte), Integer))
      DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.White
      Me.dGrid_Profils.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
      Me.dGrid_Profils.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.dGrid_Profils.AutoGenerateColumns = False
      Me.dGrid_Profils.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.col_NomProfil, Me.Col_Description, Me.col_NombreDroits, Me.col_NombreUtilisateurs})
      Me.dGrid_Profils.DataSource = Me.dBindProfils
      Me.dGrid_Profils.DisableContextMenu = False
      Me.dGrid_Profils.DisableTopLeftMenu = False
      Me.dGrid_Profils.Location = New System.Drawing.Point(3, 33)
      Me.dGrid_Profils.Name = "dGrid_Profils"
      Me.dGrid_Profils.ReadOnly = True
      Me.dGrid_Profils.RowHeadersWidth = 20
      Me.dGrid_Profils.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
      Me.dGrid_Profils.Size = New System.Drawing.Size(726, 224)
      Me.dGrid_Profils.TabIndex = 2
      '
      'col_NomProfil
      '
      Me.col_NomProfil.DataPropertyName = "NomProfil"
      DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
      DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.col_NomProfil.DefaultCellStyle = DataGridViewCellStyle2
      Me.col_NomProfil.HeaderText = "Nom"
      Me.col_NomProfil.Name = "col_NomProfil"
      Me.col_NomProfil.ReadOnly = True
      '
      'Col_Description
      '
      Me.Col_Description.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
      Me.Col_Description.DataPropertyName = "Description"
      Me.Col_Description.HeaderText = "Description"
      Me.Col_Description.Name = "Col_Description"
      Me.Col_Description.ReadOnly = True
      Me.Col_Description.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
      '
      'col_NombreDroits
      '
      Me.col_NombreDroits.DataPropertyName = "NombreDroits"
      DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
      DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.col_NombreDroits.DefaultCellStyle = DataGridViewCellStyle3
      Me.col_NombreDroits.HeaderText = "Nb. Droits"
      Me.col_NombreDroits.Name = "col_NombreDroits"
      Me.col_NombreDroits.ReadOnly = True
      Me.col_NombreDroits.Width = 80
      '
      'col_NombreUtilisateurs
      '
      Me.col_NombreUtilisateurs.DataPropertyName = "NombreUtilisateurs"
      DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
      DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.col_NombreUtilisateurs.DefaultCellStyle = DataGridViewCellStyle4
      Me.col_NombreUtilisateurs.HeaderText = "Nb. Util."
      Me.col_NombreUtilisateurs.Name = "col_NombreUtilisateurs"
      Me.col_NombreUtilisateurs.ReadOnly = True
      Me.col_NombreUtilisateurs.Width = 80
      '
      'KryptonGroup1
      '
      Me.KryptonGroup1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.KryptonGroup1.Location = New System.Drawing.Point(10, 86)
      Me.KryptonGroup1.Name = "KryptonGroup1"
      '
      'KryptonGroup1.Panel
      '
      Me.KryptonGroup1.Panel.Controls.Add(Me.txtNomApplication)
      Me.KryptonGroup1.Panel.Controls.Add(Me.btnModifUsers)
      Me.KryptonGroup1.Panel.Controls.Add(Me.btnModifDroit)
      Me.KryptonGroup1.Panel.Controls.Add(Me.btnNew)
      Me.KryptonGroup1.Panel.Controls.Add(Me.KryptonLabel1)
      Me.KryptonGroup1.Panel.Controls.Add(Me.dGrid_Profils)
      Me.KryptonGroup1.Panel.Controls.Add(Me.Btn_Fermer)
      Me.KryptonGroup1.Panel.Controls.Add(Me.btnSuppr)
      Me.KryptonGroup1.Size = New System.Drawing.Size(741, 328)
      Me.KryptonGroup1.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
      Me.KryptonGroup1.StateCommon.Border.Rounding = 7
      Me.KryptonGroup1.TabIndex = 0
      '
      'btnModifUsers
      '
      Me.btnModifUsers.Anchor = System.Windows.Forms.AnchorStyles.Bottom
      Me.btnModifUsers.Location = New System.Drawing.Point(367, 263)
      Me.btnModifUsers.Name = "btnModifUsers"
      Me.btnModifUsers.Size = New System.Drawing.Size(207, 25)
      Me.btnModifUsers.TabIndex = 5
      Me.btnModifUsers.Values.Image = CType(resources.GetObject("btnModifUsers.Values.Image"), System.Drawing.Image)
      Me.btnModifUsers.Values.Text = "Modifier les utilisateurs de ce profil"
      '
      'btnModifDroit
      '
      Me.btnModifDroit.Anchor = System.Windows.Forms.AnchorStyles.Bottom
      Me.btnModifDroit.Location = New System.Drawing.Point(162, 263)
      Me.btnModifDroit.Name = "btnModifDroit"
      Me.btnModifDroit.Size = New System.Drawing.Size(199, 25)
      Me.btnModifDroit.TabIndex = 4
      Me.btnModifDroit.Values.Image = CType(resources.GetObject("btnModifDroit.Values.Image"), System.Drawing.Image)
      Me.btnModifDroit.Values.Text = "Modifier les droits de ce profil"
      '
      'btnNew
      '
      Me.btnNew.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
      Me.btnNew.Location = New System.Drawing.Point(3, 263)
      Me.btnNew.Name = "btnNew"
      Me.btnNew.Size = New System.Drawing.Size(153, 25)
      Me.btnNew.TabIndex = 3
      Me.btnNew.Values.Image = CType(resources.GetObject("btnNew.Values.Image"), System.Drawing.Image)
      Me.btnNew.Values.Text = "Créer un nouveau profil"
      '
      'KryptonLabel1
      '
      Me.KryptonLabel1.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitlePanel
      Me.KryptonLabel1.Location = New System.Drawing.Point(3, 3)
      Me.KryptonLabel1.Name = "KryptonLabel1"
      Me.KryptonLabel1.Size = New System.Drawing.Size(139, 24)
      Me.KryptonLabel1.TabIndex = 0
      Me.KryptonLabel1.Values.Text = "Liste des profils"
      '
      'dBindProfils
      '
      Me.dBindProfils.DataSource = GetType(Lordaren.Progs.Objets.Security.Profil)
      '
      'txtNomApplication
      '
      Me.txtNomApplication.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.txtNomApplication.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.TextBox
      Me.txtNomApplication.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.txtNomApplication.LabelText = "Nom de l'application"
      Me.txtNomApplication.Location = New System.Drawing.Point(379, 8)
      Me.txtNomApplication.MaxLength = 255
      Me.txtNomApplication.Name = "txtNomApplication"
      Me.txtNomApplication.ReadOnly = True
      Me.txtNomApplication.Size = New System.Drawing.Size(350, 19)
      Me.txtNomApplication.TabIndex = 1
      Me.txtNomApplication.TabStop = False
      Me.txtNomApplication.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
      Me.txtNomApplication.TextBackColor = System.Drawing.Color.Empty
      '
      'GestionProfils
      '
      Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
      Me.BanniereImage = CType(resources.GetObject("$this.BanniereImage"), System.Drawing.Image)
      Me.BanniereTexte = "Cette fenêtre permet de gérer les profils d'utilisation du logiciel."
      Me.BanniereTitre = "Paramètrage des profils d'utilisation du logiciel"
      Me.ClientSize = New System.Drawing.Size(757, 441)
      Me.Controls.Add(Me.KryptonGroup1)
      Me.Cursor = System.Windows.Forms.Cursors.Default
      Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
      Me.MinimumSize = New System.Drawing.Size(763, 467)
      Me.Name = "GestionProfils"
      Me.ShowBanniere = True
      Me.ShowStatusStrip = True
      Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
      Me.Text = "Autorisations - Gestion des profils"
      Me.Controls.SetChildIndex(Me.KryptonGroup1, 0)
      CType(Me.dGrid_Profils, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).EndInit()
      Me.KryptonGroup1.Panel.ResumeLayout(False)
      Me.KryptonGroup1.Panel.PerformLayout()
      CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).EndInit()
      Me.KryptonGroup1.ResumeLayout(False)
      CType(Me.dBindProfils, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.txtNomApplication, System.ComponentModel.ISupportInitialize).EndInit()
      Me.ResumeLayout(False)
      Me.PerformLayout()

    End Sub

    Friend WithEvents Btn_Fermer As KryptonButton
    Friend WithEvents btnSuppr As KryptonButton
    Friend WithEvents dGrid_Profils As GallaTor.Winforms.Krypton.Controls.DataGridView
    Friend WithEvents dBindProfils As BindingSource
    Friend WithEvents KryptonGroup1 As KryptonGroup
    Friend WithEvents KryptonLabel1 As KryptonLabel
    Friend WithEvents btnNew As KryptonButton
    Friend WithEvents btnModifDroit As KryptonButton
    Friend WithEvents col_NomProfil As DataGridViewTextBoxColumn
    Friend WithEvents Col_Description As DataGridViewTextBoxColumn
    Friend WithEvents col_NombreDroits As DataGridViewTextBoxColumn
    Friend WithEvents col_NombreUtilisateurs As DataGridViewTextBoxColumn
    Friend WithEvents btnModifUsers As KryptonButton
    Friend WithEvents txtNomApplication As LabeledTextBox
  End Class
End Namespace
