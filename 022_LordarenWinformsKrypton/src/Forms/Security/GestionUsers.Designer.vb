Imports System.ComponentModel
Imports ComponentFactory.Krypton.Toolkit

Namespace Forms.Security
  <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
  Partial Public NotInheritable Class GestionUsers
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

    <DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
      If disposing AndAlso components IsNot Nothing Then
        components.Dispose()
      End If
      MyBase.Dispose(disposing)
    End Sub

    Private components As IContainer

    <DebuggerStepThrough()>
    Private Sub InitializeComponent()
      Me.components = New System.ComponentModel.Container()
      Me.KryptonGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
      Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
      Me.dGrid_Users = New GallaTor.Winforms.Krypton.Controls.DataGridView()
      Me.col_Nom = New System.Windows.Forms.DataGridViewTextBoxColumn()
      Me.col_Prenom = New System.Windows.Forms.DataGridViewTextBoxColumn()
      Me.col_WindowsIdentity = New System.Windows.Forms.DataGridViewTextBoxColumn()
      Me.col_Organisme = New System.Windows.Forms.DataGridViewTextBoxColumn()
      Me.col_NombreProfils = New System.Windows.Forms.DataGridViewTextBoxColumn()
      Me.btnModifProfils = New ComponentFactory.Krypton.Toolkit.KryptonButton()
      Me.Btn_Fermer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
      Me.dBindUsers = New System.Windows.Forms.BindingSource(Me.components)
      CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.KryptonGroup1.Panel.SuspendLayout()
      Me.KryptonGroup1.SuspendLayout()
      CType(Me.dGrid_Users, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.dBindUsers, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.SuspendLayout()
      '
      'KryptonGroup1
      '
      Me.KryptonGroup1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.KryptonGroup1.Location = New System.Drawing.Point(10, 86)
      Me.KryptonGroup1.Name = "KryptonGroup1"
      Me.KryptonGroup1.Panel.Controls.Add(Me.KryptonLabel1)
      Me.KryptonGroup1.Panel.Controls.Add(Me.dGrid_Users)
      Me.KryptonGroup1.Panel.Controls.Add(Me.btnModifProfils)
      Me.KryptonGroup1.Panel.Controls.Add(Me.Btn_Fermer)
      Me.KryptonGroup1.Size = New System.Drawing.Size(741, 328)
      Me.KryptonGroup1.StateCommon.Border.DrawBorders = ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.All
      Me.KryptonGroup1.StateCommon.Border.Rounding = 7
      Me.KryptonGroup1.TabIndex = 0
      '
      'KryptonLabel1
      '
      Me.KryptonLabel1.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitlePanel
      Me.KryptonLabel1.Location = New System.Drawing.Point(3, 3)
      Me.KryptonLabel1.Name = "KryptonLabel1"
      Me.KryptonLabel1.TabIndex = 0
      Me.KryptonLabel1.Values.Text = "Liste des utilisateurs"
      '
      'dGrid_Users
      '
      Me.dGrid_Users.AllowUserToAddRows = False
      Me.dGrid_Users.AllowUserToDeleteRows = False
      Me.dGrid_Users.AllowUserToResizeRows = False
      Me.dGrid_Users.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.dGrid_Users.AutoGenerateColumns = False
      Me.dGrid_Users.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.col_Nom, Me.col_Prenom, Me.col_WindowsIdentity, Me.col_Organisme, Me.col_NombreProfils})
      Me.dGrid_Users.DataSource = Me.dBindUsers
      Me.dGrid_Users.Location = New System.Drawing.Point(3, 33)
      Me.dGrid_Users.MultiSelect = False
      Me.dGrid_Users.Name = "dGrid_Users"
      Me.dGrid_Users.ReadOnly = True
      Me.dGrid_Users.RowHeadersWidth = 20
      Me.dGrid_Users.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
      Me.dGrid_Users.Size = New System.Drawing.Size(726, 224)
      Me.dGrid_Users.TabIndex = 1
      '
      'col_Nom
      '
      Me.col_Nom.DataPropertyName = "Nom"
      Me.col_Nom.HeaderText = "Nom"
      Me.col_Nom.Name = "col_Nom"
      Me.col_Nom.ReadOnly = True
      Me.col_Nom.Width = 150
      '
      'col_Prenom
      '
      Me.col_Prenom.DataPropertyName = "Prenom"
      Me.col_Prenom.HeaderText = "Prénom"
      Me.col_Prenom.Name = "col_Prenom"
      Me.col_Prenom.ReadOnly = True
      Me.col_Prenom.Width = 120
      '
      'col_WindowsIdentity
      '
      Me.col_WindowsIdentity.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
      Me.col_WindowsIdentity.DataPropertyName = "WindowsIdentity"
      Me.col_WindowsIdentity.HeaderText = "Compte Windows"
      Me.col_WindowsIdentity.Name = "col_WindowsIdentity"
      Me.col_WindowsIdentity.ReadOnly = True
      '
      'col_Organisme
      '
      Me.col_Organisme.DataPropertyName = "LibelleOrganismeNomCourt"
      Me.col_Organisme.HeaderText = "Organisme"
      Me.col_Organisme.Name = "col_Organisme"
      Me.col_Organisme.ReadOnly = True
      '
      'col_NombreProfils
      '
      Me.col_NombreProfils.DataPropertyName = "NombreProfils"
      Me.col_NombreProfils.HeaderText = "Nb. Profils"
      Me.col_NombreProfils.Name = "col_NombreProfils"
      Me.col_NombreProfils.ReadOnly = True
      Me.col_NombreProfils.Width = 80
      '
      'btnModifProfils
      '
      Me.btnModifProfils.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
      Me.btnModifProfils.Location = New System.Drawing.Point(3, 263)
      Me.btnModifProfils.Name = "btnModifProfils"
      Me.btnModifProfils.Size = New System.Drawing.Size(240, 25)
      Me.btnModifProfils.TabIndex = 2
      Me.btnModifProfils.Values.Text = "Modifier les profils de cet utilisateur"
      '
      'Btn_Fermer
      '
      Me.Btn_Fermer.Anchor = System.Windows.Forms.AnchorStyles.Bottom
      Me.Btn_Fermer.Location = New System.Drawing.Point(332, 294)
      Me.Btn_Fermer.Name = "Btn_Fermer"
      Me.Btn_Fermer.Size = New System.Drawing.Size(70, 25)
      Me.Btn_Fermer.TabIndex = 3
      Me.Btn_Fermer.Values.Text = "Fermer"
      '
      'dBindUsers
      '
      Me.dBindUsers.DataSource = GetType(Lordaren.Progs.Objets.Security.RegisteredUser)
      '
      'GestionUsers
      '
      Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
      Me.BanniereTexte = "Cette fenêtre permet de gérer les profils des utilisateurs du logiciel."
      Me.BanniereTitre = "Paramètrage des utilisateurs du logiciel"
      Me.ClientSize = New System.Drawing.Size(757, 441)
      Me.Controls.Add(Me.KryptonGroup1)
      Me.MinimumSize = New System.Drawing.Size(763, 467)
      Me.Name = "GestionUsers"
      Me.ShowBanniere = True
      Me.ShowStatusStrip = True
      Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
      Me.Text = "Autorisations - Gestion des utilisateurs"
      Me.Controls.SetChildIndex(Me.KryptonGroup1, 0)
      CType(Me.dGrid_Users, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).EndInit()
      Me.KryptonGroup1.Panel.ResumeLayout(False)
      Me.KryptonGroup1.Panel.PerformLayout()
      CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).EndInit()
      Me.KryptonGroup1.ResumeLayout(False)
      CType(Me.dBindUsers, System.ComponentModel.ISupportInitialize).EndInit()
      Me.ResumeLayout(False)
      Me.PerformLayout()

    End Sub

    Friend WithEvents KryptonGroup1 As KryptonGroup
    Friend WithEvents KryptonLabel1 As KryptonLabel
    Friend WithEvents dGrid_Users As GallaTor.Winforms.Krypton.Controls.DataGridView
    Friend WithEvents col_Nom As DataGridViewTextBoxColumn
    Friend WithEvents col_Prenom As DataGridViewTextBoxColumn
    Friend WithEvents col_WindowsIdentity As DataGridViewTextBoxColumn
    Friend WithEvents col_Organisme As DataGridViewTextBoxColumn
    Friend WithEvents col_NombreProfils As DataGridViewTextBoxColumn
    Friend WithEvents btnModifProfils As KryptonButton
    Friend WithEvents Btn_Fermer As KryptonButton
    Friend WithEvents dBindUsers As BindingSource
  End Class
End Namespace
