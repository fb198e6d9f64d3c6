Namespace Forms.Commandes
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public NotInheritable Class LotCommandes
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
        Me.Btn_Fermer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.dGrid_Lots = New GallaTor.Winforms.Krypton.Controls.DataGridView()
        Me.Col_NumLot = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_DtCreation = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_Categorie = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_RefExterne = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_Commentaire = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_NbCommandes = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dBind_Lots = New System.Windows.Forms.BindingSource(Me.components)
        Me.KryptonGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
        Me.ctlAnnee = New GallaTor.Winforms.Krypton.Controls.AnneeSelector()
        Me.ctlOrganisme = New Lordaren.Winforms.Krypton.Controls.OrganismeSelector()
        Me.KryptonGroup2 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
        Me.Ctl_MajLotCde = New Lordaren.Facturation.Winforms.Krypton.Controls.CtlMajLotCde()
        CType(Me.dGrid_Lots, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dBind_Lots, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonGroup1.Panel.SuspendLayout()
        Me.KryptonGroup1.SuspendLayout()
        CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonGroup2.Panel.SuspendLayout()
        Me.KryptonGroup2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Btn_Fermer
        '
        Me.Btn_Fermer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Fermer.Location = New System.Drawing.Point(719, 30)
        Me.Btn_Fermer.Name = "Btn_Fermer"
        Me.Btn_Fermer.Size = New System.Drawing.Size(70, 26)
        Me.Btn_Fermer.TabIndex = 3
        Me.Btn_Fermer.Values.Text = "Fermer"
        '
        'dGrid_Lots
        '
        Me.dGrid_Lots.AllowUserToAddRows = False
        Me.dGrid_Lots.AllowUserToDeleteRows = False
        Me.dGrid_Lots.AllowUserToResizeRows = False
        Me.dGrid_Lots.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dGrid_Lots.AutoGenerateColumns = False
        Me.dGrid_Lots.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_NumLot, Me.Col_DtCreation, Me.Col_Categorie, Me.Col_RefExterne, Me.Col_Commentaire, Me.Col_NbCommandes})
        Me.dGrid_Lots.DataSource = Me.dBind_Lots
        Me.dGrid_Lots.Location = New System.Drawing.Point(3, 62)
        Me.dGrid_Lots.MultiSelect = False
        Me.dGrid_Lots.Name = "dGrid_Lots"
        Me.dGrid_Lots.ReadOnly = True
        Me.dGrid_Lots.RowHeadersWidth = 20
        Me.dGrid_Lots.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dGrid_Lots.Size = New System.Drawing.Size(786, 200)
        Me.dGrid_Lots.TabIndex = 1
        '
        'Col_NumLot
        '
        Me.Col_NumLot.DataPropertyName = "LibelleNumeroLot"
        Me.Col_NumLot.HeaderText = "N° lot"
        Me.Col_NumLot.Name = "Col_NumLot"
        Me.Col_NumLot.ReadOnly = True
        Me.Col_NumLot.Width = 80
        '
        'Col_DtCreation
        '
        Me.Col_DtCreation.DataPropertyName = "DateCreation"
        Me.Col_DtCreation.HeaderText = "Créé le"
        Me.Col_DtCreation.Name = "Col_DtCreation"
        Me.Col_DtCreation.ReadOnly = True
        '
        'Col_Categorie
        '
        Me.Col_Categorie.DataPropertyName = "LibelleCategorieLot"
        Me.Col_Categorie.HeaderText = "Catégorie"
        Me.Col_Categorie.Name = "Col_Categorie"
        Me.Col_Categorie.ReadOnly = True
        '
        'Col_RefExterne
        '
        Me.Col_RefExterne.DataPropertyName = "ReferenceExterne"
        Me.Col_RefExterne.HeaderText = "Réf. externe"
        Me.Col_RefExterne.Name = "Col_RefExterne"
        Me.Col_RefExterne.ReadOnly = True
        Me.Col_RefExterne.Width = 200
        '
        'Col_Commentaire
        '
        Me.Col_Commentaire.DataPropertyName = "Commentaire"
        Me.Col_Commentaire.HeaderText = "Commentaire"
        Me.Col_Commentaire.Name = "Col_Commentaire"
        Me.Col_Commentaire.ReadOnly = True
        '
        'Col_NbCommandes
        '
        Me.Col_NbCommandes.DataPropertyName = "NombreCommandes"
        Me.Col_NbCommandes.HeaderText = "Nb cdes"
        Me.Col_NbCommandes.Name = "Col_NbCommandes"
        Me.Col_NbCommandes.ReadOnly = True
        Me.Col_NbCommandes.Width = 70
        '
        'KryptonGroup1
        '
        Me.KryptonGroup1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.KryptonGroup1.Location = New System.Drawing.Point(3, 26)
        Me.KryptonGroup1.Name = "KryptonGroup1"
        Me.KryptonGroup1.Panel.Controls.Add(Me.ctlAnnee)
        Me.KryptonGroup1.Panel.Controls.Add(Me.ctlOrganisme)
        Me.KryptonGroup1.Size = New System.Drawing.Size(710, 32)
        Me.KryptonGroup1.TabIndex = 0
        '
        'ctlAnnee
        '
        Me.ctlAnnee.AnneesSortDirection = System.ComponentModel.ListSortDirection.Descending
        Me.ctlAnnee.Location = New System.Drawing.Point(380, 3)
        Me.ctlAnnee.Name = "ctlAnnee"
        Me.ctlAnnee.Size = New System.Drawing.Size(150, 24)
        Me.ctlAnnee.TabIndex = 1
        Me.ctlAnnee.Titre = "Année"
        '
        'ctlOrganisme
        '
        Me.ctlOrganisme.LoadMode = Lordaren.Winforms.Krypton.Controls.CtlOrganismeLoadMode.UtiliserContexteSecurite
        Me.ctlOrganisme.Location = New System.Drawing.Point(3, 3)
        Me.ctlOrganisme.Name = "ctlOrganisme"
        Me.ctlOrganisme.Size = New System.Drawing.Size(360, 24)
        Me.ctlOrganisme.TabIndex = 0
        '
        'KryptonGroup2
        '
        Me.KryptonGroup2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.KryptonGroup2.Location = New System.Drawing.Point(3, 266)
        Me.KryptonGroup2.Name = "KryptonGroup2"
        Me.KryptonGroup2.Panel.Controls.Add(Me.Ctl_MajLotCde)
        Me.KryptonGroup2.Size = New System.Drawing.Size(786, 200)
        Me.KryptonGroup2.TabIndex = 2
        '
        'Ctl_MajLotCde
        '
        Me.Ctl_MajLotCde.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Ctl_MajLotCde.Name = "Ctl_MajLotCde"
        Me.Ctl_MajLotCde.TabIndex = 0
        '
        'LotCommandes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(792, 492)
        Me.Controls.Add(Me.KryptonGroup2)
        Me.Controls.Add(Me.KryptonGroup1)
        Me.Controls.Add(Me.dGrid_Lots)
        Me.Controls.Add(Me.Btn_Fermer)
        Me.Name = "LotCommandes"
        Me.Text = "Facturation - Commandes - Lots de commandes"
        Me.Controls.SetChildIndex(Me.Btn_Fermer, 0)
        Me.Controls.SetChildIndex(Me.dGrid_Lots, 0)
        Me.Controls.SetChildIndex(Me.KryptonGroup1, 0)
        Me.Controls.SetChildIndex(Me.KryptonGroup2, 0)
        CType(Me.dGrid_Lots, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dBind_Lots, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup1.Panel.ResumeLayout(False)
        CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup1.ResumeLayout(False)
        CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup2.Panel.ResumeLayout(False)
        CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Btn_Fermer As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents dGrid_Lots As GallaTor.Winforms.Krypton.Controls.DataGridView
    Friend WithEvents Col_NumLot As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_DtCreation As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_Categorie As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_RefExterne As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_Commentaire As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_NbCommandes As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dBind_Lots As System.Windows.Forms.BindingSource
    Friend WithEvents KryptonGroup1 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Friend WithEvents ctlAnnee As GallaTor.Winforms.Krypton.Controls.AnneeSelector
    Friend WithEvents ctlOrganisme As Lordaren.Winforms.Krypton.Controls.OrganismeSelector
    Friend WithEvents KryptonGroup2 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Friend WithEvents Ctl_MajLotCde As Lordaren.Facturation.Winforms.Krypton.Controls.CtlMajLotCde
End Class
End Namespace
