Imports GallaTor.Winforms.Krypton.Controls
Imports ComponentFactory.Krypton.Toolkit
Imports System.ComponentModel

Namespace Facturation.Winforms.Krypton.Forms.GestionCotisation
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Public NotInheritable Class GestionTypeCotis
        Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

        'Form remplace la méthode Dispose pour nettoyer la liste des composants.
        <DebuggerNonUserCode()>
        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

        'Requise par le Concepteur Windows Form
        Private components As System.ComponentModel.IContainer

        'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
        'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
        'Ne la modifiez pas à l'aide de l'éditeur de code.
        <DebuggerStepThrough()>
        Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container()
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GestionTypeCotis))
            Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
            Me.Btn_Fermer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
            Me.MultiSel_Liste = New GallaTor.Winforms.Krypton.Controls.MultiSelect()
            Me.btnSupprTypeCotis = New ComponentFactory.Krypton.Toolkit.KryptonButton()
            Me.dGrid_Cotisations = New GallaTor.Winforms.Krypton.Controls.DataGridView()
            Me.Col_Selected = New System.Windows.Forms.DataGridViewCheckBoxColumn()
            Me.colCodeDepartementSelection = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.Col_LibelleTypeCotisation = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.colEstUtilise = New System.Windows.Forms.DataGridViewCheckBoxColumn()
            Me.dBindTypeCotisations = New System.Windows.Forms.BindingSource(Me.components)
            Me.KryptonGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
            Me.btnNew = New ComponentFactory.Krypton.Toolkit.KryptonButton()
            Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
            Me.KryptonGroup2 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
            Me.cmbEspece = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
            Me.ctlAnnee = New GallaTor.Winforms.Krypton.Controls.AnneeSelector()
            Me.ctlOrganisme = New Lordaren.Winforms.Krypton.Controls.OrganismeSelector()
            CType(Me.MultiSel_Liste, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.dGrid_Cotisations, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.dBindTypeCotisations, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.KryptonGroup1.Panel.SuspendLayout()
            Me.KryptonGroup1.SuspendLayout()
            CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.KryptonGroup2.Panel.SuspendLayout()
            Me.KryptonGroup2.SuspendLayout()
            CType(Me.cmbEspece, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.ctlAnnee, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.ctlOrganisme, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'Btn_Fermer
            '
            Me.Btn_Fermer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.Btn_Fermer.Location = New System.Drawing.Point(659, 229)
            Me.Btn_Fermer.Name = "Btn_Fermer"
            Me.Btn_Fermer.Size = New System.Drawing.Size(70, 25)
            Me.Btn_Fermer.TabIndex = 5
            Me.Btn_Fermer.Values.Image = CType(resources.GetObject("Btn_Fermer.Values.Image"), System.Drawing.Image)
            Me.Btn_Fermer.Values.Text = "Fermer"
            '
            'MultiSel_Liste
            '
            Me.MultiSel_Liste.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.MultiSel_Liste.Location = New System.Drawing.Point(3, 229)
            Me.MultiSel_Liste.MaximumSize = New System.Drawing.Size(50, 25)
            Me.MultiSel_Liste.MinimumSize = New System.Drawing.Size(50, 25)
            Me.MultiSel_Liste.Name = "MultiSel_Liste"
            Me.MultiSel_Liste.Size = New System.Drawing.Size(50, 25)
            Me.MultiSel_Liste.TabIndex = 2
            '
            'btnSupprTypeCotis
            '
            Me.btnSupprTypeCotis.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.btnSupprTypeCotis.Location = New System.Drawing.Point(376, 229)
            Me.btnSupprTypeCotis.Name = "btnSupprTypeCotis"
            Me.btnSupprTypeCotis.Size = New System.Drawing.Size(277, 25)
            Me.btnSupprTypeCotis.TabIndex = 4
            Me.btnSupprTypeCotis.Values.Image = CType(resources.GetObject("btnSupprTypeCotis.Values.Image"), System.Drawing.Image)
            Me.btnSupprTypeCotis.Values.Text = "Suppr. les types de cotisations sélectionnées"
            '
            'dGrid_Cotisations
            '
            Me.dGrid_Cotisations.AllowUserToAddRows = False
            Me.dGrid_Cotisations.AllowUserToDeleteRows = False
            Me.dGrid_Cotisations.AllowUserToResizeRows = False
            DataGridViewCellStyle3.BackColor = System.Drawing.Color.White
            DataGridViewCellStyle3.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(198, Byte), Integer))
            DataGridViewCellStyle3.SelectionForeColor = System.Drawing.Color.White
            Me.dGrid_Cotisations.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle3
            Me.dGrid_Cotisations.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.dGrid_Cotisations.AutoGenerateColumns = False
            Me.dGrid_Cotisations.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_Selected, Me.colCodeDepartementSelection, Me.Col_LibelleTypeCotisation, Me.colEstUtilise})
            Me.dGrid_Cotisations.DataSource = Me.dBindTypeCotisations
            Me.dGrid_Cotisations.DisableContextMenu = False
            Me.dGrid_Cotisations.DisableTopLeftMenu = False
            Me.dGrid_Cotisations.Location = New System.Drawing.Point(3, 33)
            Me.dGrid_Cotisations.Name = "dGrid_Cotisations"
            Me.dGrid_Cotisations.RowHeadersWidth = 20
            Me.dGrid_Cotisations.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
            Me.dGrid_Cotisations.Size = New System.Drawing.Size(726, 186)
            Me.dGrid_Cotisations.TabIndex = 1
            '
            'Col_Selected
            '
            Me.Col_Selected.DataPropertyName = "Selected"
            Me.Col_Selected.FillWeight = 20.0!
            Me.Col_Selected.Frozen = True
            Me.Col_Selected.HeaderText = "*"
            Me.Col_Selected.Name = "Col_Selected"
            Me.Col_Selected.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
            Me.Col_Selected.Width = 20
            '
            'colCodeDepartementSelection
            '
            Me.colCodeDepartementSelection.DataPropertyName = "CodeDepartementSelection"
            Me.colCodeDepartementSelection.HeaderText = "Dept."
            Me.colCodeDepartementSelection.Name = "colCodeDepartementSelection"
            Me.colCodeDepartementSelection.ReadOnly = True
            Me.colCodeDepartementSelection.Width = 50
            '
            'Col_LibelleTypeCotisation
            '
            Me.Col_LibelleTypeCotisation.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
            Me.Col_LibelleTypeCotisation.DataPropertyName = "Libelle"
            Me.Col_LibelleTypeCotisation.HeaderText = "Type de cotisation"
            Me.Col_LibelleTypeCotisation.Name = "Col_LibelleTypeCotisation"
            Me.Col_LibelleTypeCotisation.ReadOnly = True
            Me.Col_LibelleTypeCotisation.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
            '
            'colEstUtilise
            '
            Me.colEstUtilise.DataPropertyName = "EstUtilise"
            Me.colEstUtilise.HeaderText = "Est utilisé"
            Me.colEstUtilise.Name = "colEstUtilise"
            Me.colEstUtilise.ReadOnly = True
            Me.colEstUtilise.Width = 60
            '
            'dBindTypeCotisations
            '
            Me.dBindTypeCotisations.DataSource = GetType(Lordaren.Facturation.Objets.TypeCotisation)
            '
            'KryptonGroup1
            '
            Me.KryptonGroup1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.KryptonGroup1.Location = New System.Drawing.Point(10, 142)
            Me.KryptonGroup1.Name = "KryptonGroup1"
            '
            'KryptonGroup1.Panel
            '
            Me.KryptonGroup1.Panel.Controls.Add(Me.btnNew)
            Me.KryptonGroup1.Panel.Controls.Add(Me.KryptonLabel1)
            Me.KryptonGroup1.Panel.Controls.Add(Me.dGrid_Cotisations)
            Me.KryptonGroup1.Panel.Controls.Add(Me.MultiSel_Liste)
            Me.KryptonGroup1.Panel.Controls.Add(Me.Btn_Fermer)
            Me.KryptonGroup1.Panel.Controls.Add(Me.btnSupprTypeCotis)
            Me.KryptonGroup1.Size = New System.Drawing.Size(741, 272)
            Me.KryptonGroup1.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                        Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                        Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
            Me.KryptonGroup1.StateCommon.Border.Rounding = 7
            Me.KryptonGroup1.TabIndex = 3
            '
            'btnNew
            '
            Me.btnNew.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.btnNew.Location = New System.Drawing.Point(135, 229)
            Me.btnNew.Name = "btnNew"
            Me.btnNew.Size = New System.Drawing.Size(235, 25)
            Me.btnNew.TabIndex = 3
            Me.btnNew.Values.Image = CType(resources.GetObject("btnNew.Values.Image"), System.Drawing.Image)
            Me.btnNew.Values.Text = "Créer un nouveau type de cotisation"
            '
            'KryptonLabel1
            '
            Me.KryptonLabel1.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalPanel
            Me.KryptonLabel1.Location = New System.Drawing.Point(3, 3)
            Me.KryptonLabel1.Name = "KryptonLabel1"
            Me.KryptonLabel1.Size = New System.Drawing.Size(249, 24)
            Me.KryptonLabel1.TabIndex = 0
            Me.KryptonLabel1.Values.Text = "Liste des types de cotisations"
            '
            'KryptonGroup2
            '
            Me.KryptonGroup2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.KryptonGroup2.Location = New System.Drawing.Point(10, 86)
            Me.KryptonGroup2.Name = "KryptonGroup2"
            '
            'KryptonGroup2.Panel
            '
            Me.KryptonGroup2.Panel.Controls.Add(Me.cmbEspece)
            Me.KryptonGroup2.Panel.Controls.Add(Me.ctlAnnee)
            Me.KryptonGroup2.Panel.Controls.Add(Me.ctlOrganisme)
            Me.KryptonGroup2.Size = New System.Drawing.Size(741, 50)
            Me.KryptonGroup2.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                        Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                        Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
            Me.KryptonGroup2.StateCommon.Border.Rounding = 7
            Me.KryptonGroup2.TabIndex = 2
            '
            'cmbEspece
            '
            Me.cmbEspece.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
            Me.cmbEspece.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.cmbEspece.Location = New System.Drawing.Point(3, 12)
            Me.cmbEspece.Name = "cmbEspece"
            Me.cmbEspece.Size = New System.Drawing.Size(147, 18)
            Me.cmbEspece.TabIndex = 0
            Me.cmbEspece.Titre = "Espèce"
            '
            'ctlAnnee
            '
            Me.ctlAnnee.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
            Me.ctlAnnee.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.ctlAnnee.Location = New System.Drawing.Point(156, 12)
            Me.ctlAnnee.Name = "ctlAnnee"
            Me.ctlAnnee.Size = New System.Drawing.Size(120, 18)
            Me.ctlAnnee.TabIndex = 1
            Me.ctlAnnee.Titre = "Campagne"
            '
            'ctlOrganisme
            '
            Me.ctlOrganisme.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.ctlOrganisme.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
            Me.ctlOrganisme.Comptabilite = Nothing
            Me.ctlOrganisme.DisplayMode = Lordaren.Winforms.Krypton.Controls.CtlOrganismeDisplayMode.LibelleCourt
            Me.ctlOrganisme.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.ctlOrganisme.LoadMode = Lordaren.Winforms.Krypton.Controls.CtlOrganismeLoadMode.UtiliserContexteSecurite
            Me.ctlOrganisme.Location = New System.Drawing.Point(282, 12)
            Me.ctlOrganisme.Name = "ctlOrganisme"
            Me.ctlOrganisme.Organisme = Nothing
            Me.ctlOrganisme.Size = New System.Drawing.Size(443, 18)
            Me.ctlOrganisme.TabIndex = 2
            '
            'GestionTypeCotis
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.BanniereImage = CType(resources.GetObject("$this.BanniereImage"), System.Drawing.Image)
            Me.BanniereTexte = "Cette fenêtre permet de gérer le paramètrage des types de cotisation."
            Me.BanniereTitre = "Paramètrage des types de cotisation"
            Me.ClientSize = New System.Drawing.Size(757, 441)
            Me.Controls.Add(Me.KryptonGroup2)
            Me.Controls.Add(Me.KryptonGroup1)
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
            Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
            Me.MinimumSize = New System.Drawing.Size(763, 467)
            Me.Name = "GestionTypeCotis"
            Me.ShowBanniere = True
            Me.ShowStatusStrip = True
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            Me.Text = "Cotisations - Paramètrage des types de cotisation"
            Me.Controls.SetChildIndex(Me.KryptonGroup1, 0)
            Me.Controls.SetChildIndex(Me.KryptonGroup2, 0)
            CType(Me.MultiSel_Liste, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.dGrid_Cotisations, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.dBindTypeCotisations, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).EndInit()
            Me.KryptonGroup1.Panel.ResumeLayout(False)
            Me.KryptonGroup1.Panel.PerformLayout()
            CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).EndInit()
            Me.KryptonGroup1.ResumeLayout(False)
            CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).EndInit()
            Me.KryptonGroup2.Panel.ResumeLayout(False)
            CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).EndInit()
            Me.KryptonGroup2.ResumeLayout(False)
            CType(Me.cmbEspece, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.ctlAnnee, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.ctlOrganisme, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)
            Me.PerformLayout()

        End Sub

        Private WithEvents Btn_Fermer As KryptonButton
        Private WithEvents btnSupprTypeCotis As KryptonButton
        Private WithEvents dGrid_Cotisations As GallaTor.Winforms.Krypton.Controls.DataGridView
        Private WithEvents dBindTypeCotisations As System.Windows.Forms.BindingSource
        Private WithEvents MultiSel_Liste As MultiSelect
        Private WithEvents KryptonGroup1 As KryptonGroup
        Private WithEvents KryptonLabel1 As KryptonLabel
        Private WithEvents KryptonGroup2 As KryptonGroup
        Private WithEvents ctlOrganisme As Lordaren.Winforms.Krypton.Controls.OrganismeSelector
        Private WithEvents cmbEspece As LabeledComboBox
        Private WithEvents ctlAnnee As AnneeSelector
        Private WithEvents btnNew As KryptonButton
        Private WithEvents Col_Selected As System.Windows.Forms.DataGridViewCheckBoxColumn
        Private WithEvents colCodeDepartementSelection As System.Windows.Forms.DataGridViewTextBoxColumn
        Private WithEvents Col_LibelleTypeCotisation As System.Windows.Forms.DataGridViewTextBoxColumn
        Private WithEvents colEstUtilise As System.Windows.Forms.DataGridViewCheckBoxColumn
    End Class
End Namespace
