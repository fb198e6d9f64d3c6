Namespace Forms.Compta
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public NotInheritable Class GestLotsPaiements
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
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GestLotsPaiements))
		Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
		Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
		Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
		Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
		Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
		Me.Btn_Fermer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
		Me.dGrid_Bordereaux = New GallaTor.Winforms.Krypton.Controls.DataGridView()
		Me.Col_LibNumOrdre = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.colDateCreation = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.Col_Libelle = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.Col_Paiement_DtValidation = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.Col_TotalTTC = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.Col_NbPaiements = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.dBind_Lots = New System.Windows.Forms.BindingSource(Me.components)
		Me.KryptonGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
		Me.ctlAnnee = New GallaTor.Winforms.Krypton.Controls.AnneeSelector()
		Me.ctlOrganisme = New Lordaren.Winforms.Krypton.Controls.OrganismeSelector()
		Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
		Me.KryptonGroup2 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
		Me.ucMajLotPaiements = New Lordaren.Facturation.Winforms.Krypton.Controls.CtlFactureMajLotPaiements()
		Me.KryptonLabel2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
		CType(Me.dGrid_Bordereaux, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.dBind_Lots, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.KryptonGroup1.Panel.SuspendLayout()
		Me.KryptonGroup1.SuspendLayout()
		CType(Me.ctlAnnee, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.ctlOrganisme, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.KryptonGroup2.Panel.SuspendLayout()
		Me.KryptonGroup2.SuspendLayout()
		CType(Me.ucMajLotPaiements, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'Btn_Fermer
		'
		Me.Btn_Fermer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Btn_Fermer.Location = New System.Drawing.Point(539, 30)
		Me.Btn_Fermer.Name = "Btn_Fermer"
		Me.Btn_Fermer.Size = New System.Drawing.Size(70, 26)
		Me.Btn_Fermer.TabIndex = 5
		Me.Btn_Fermer.Values.Image = CType(resources.GetObject("Btn_Fermer.Values.Image"), System.Drawing.Image)
		Me.Btn_Fermer.Values.Text = "Fermer"
		'
		'dGrid_Bordereaux
		'
		Me.dGrid_Bordereaux.AllowUserToAddRows = False
		Me.dGrid_Bordereaux.AllowUserToDeleteRows = False
		Me.dGrid_Bordereaux.AllowUserToResizeRows = False
		DataGridViewCellStyle1.BackColor = System.Drawing.Color.White
		DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(198, Byte), Integer))
		DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.White
		Me.dGrid_Bordereaux.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
		Me.dGrid_Bordereaux.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
			Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.dGrid_Bordereaux.AutoGenerateColumns = False
		Me.dGrid_Bordereaux.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_LibNumOrdre, Me.colDateCreation, Me.Col_Libelle, Me.Col_Paiement_DtValidation, Me.Col_TotalTTC, Me.Col_NbPaiements})
		Me.dGrid_Bordereaux.DataSource = Me.dBind_Lots
		Me.dGrid_Bordereaux.Location = New System.Drawing.Point(3, 31)
		Me.dGrid_Bordereaux.MultiSelect = False
		Me.dGrid_Bordereaux.Name = "dGrid_Bordereaux"
		Me.dGrid_Bordereaux.ReadOnly = True
		Me.dGrid_Bordereaux.RowHeadersWidth = 20
		Me.dGrid_Bordereaux.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
		Me.dGrid_Bordereaux.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
		Me.dGrid_Bordereaux.Size = New System.Drawing.Size(606, 142)
		Me.dGrid_Bordereaux.TabIndex = 0
		'
		'Col_LibNumOrdre
		'
		Me.Col_LibNumOrdre.DataPropertyName = "LibelleNumeroLot"
		DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
		Me.Col_LibNumOrdre.DefaultCellStyle = DataGridViewCellStyle2
		Me.Col_LibNumOrdre.FillWeight = 75.0!
		Me.Col_LibNumOrdre.Frozen = True
		Me.Col_LibNumOrdre.HeaderText = "N° ordre"
		Me.Col_LibNumOrdre.Name = "Col_LibNumOrdre"
		Me.Col_LibNumOrdre.ReadOnly = True
		Me.Col_LibNumOrdre.ToolTipText = "N° d'ordre du lot"
		Me.Col_LibNumOrdre.Width = 75
		'
		'colDateCreation
		'
		Me.colDateCreation.DataPropertyName = "DateCreation"
		Me.colDateCreation.HeaderText = "Créé le"
		Me.colDateCreation.Name = "colDateCreation"
		Me.colDateCreation.ReadOnly = True
		'
		'Col_Libelle
		'
		Me.Col_Libelle.DataPropertyName = "Libelle"
		Me.Col_Libelle.FillWeight = 180.0!
		Me.Col_Libelle.HeaderText = "Libelle"
		Me.Col_Libelle.Name = "Col_Libelle"
		Me.Col_Libelle.ReadOnly = True
		Me.Col_Libelle.Width = 180
		'
		'Col_Paiement_DtValidation
		'
		Me.Col_Paiement_DtValidation.DataPropertyName = "DateCompta"
		DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
		Me.Col_Paiement_DtValidation.DefaultCellStyle = DataGridViewCellStyle3
		Me.Col_Paiement_DtValidation.FillWeight = 85.0!
		Me.Col_Paiement_DtValidation.HeaderText = "Dt. valid."
		Me.Col_Paiement_DtValidation.Name = "Col_Paiement_DtValidation"
		Me.Col_Paiement_DtValidation.ReadOnly = True
		Me.Col_Paiement_DtValidation.Width = 85
		'
		'Col_TotalTTC
		'
		Me.Col_TotalTTC.DataPropertyName = "TotalTTC"
		DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
		DataGridViewCellStyle4.Format = "C2"
		Me.Col_TotalTTC.DefaultCellStyle = DataGridViewCellStyle4
		Me.Col_TotalTTC.FillWeight = 80.0!
		Me.Col_TotalTTC.HeaderText = "Total TTC"
		Me.Col_TotalTTC.Name = "Col_TotalTTC"
		Me.Col_TotalTTC.ReadOnly = True
		Me.Col_TotalTTC.Width = 80
		'
		'Col_NbPaiements
		'
		Me.Col_NbPaiements.DataPropertyName = "NombrePaiements"
		DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
		Me.Col_NbPaiements.DefaultCellStyle = DataGridViewCellStyle5
		Me.Col_NbPaiements.FillWeight = 50.0!
		Me.Col_NbPaiements.HeaderText = "Nb. "
		Me.Col_NbPaiements.Name = "Col_NbPaiements"
		Me.Col_NbPaiements.ReadOnly = True
		Me.Col_NbPaiements.Width = 50
		'
		'dBind_Lots
		'
		Me.dBind_Lots.AllowNew = False
		Me.dBind_Lots.DataSource = GetType(Global.Lordaren.Facturation.Objets.LotPaiements)
		'
		'KryptonGroup1
		'
		Me.KryptonGroup1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.KryptonGroup1.Location = New System.Drawing.Point(2, 84)
		Me.KryptonGroup1.Name = "KryptonGroup1"
		'
		'KryptonGroup1.Panel
		'
		Me.KryptonGroup1.Panel.Controls.Add(Me.ctlAnnee)
		Me.KryptonGroup1.Panel.Controls.Add(Me.ctlOrganisme)
		Me.KryptonGroup1.Panel.Controls.Add(Me.KryptonLabel1)
		Me.KryptonGroup1.Panel.Controls.Add(Me.Btn_Fermer)
		Me.KryptonGroup1.Size = New System.Drawing.Size(619, 66)
		Me.KryptonGroup1.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
			Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
			Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
		Me.KryptonGroup1.StateCommon.Border.Rounding = 7
		Me.KryptonGroup1.TabIndex = 4
		'
		'ctlAnnee
		'
		Me.ctlAnnee.AnneesSortDirection = System.ComponentModel.ListSortDirection.Descending
		Me.ctlAnnee.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.NoBackground
		Me.ctlAnnee.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.ctlAnnee.Location = New System.Drawing.Point(170, 33)
		Me.ctlAnnee.Name = "ctlAnnee"
		Me.ctlAnnee.Size = New System.Drawing.Size(166, 20)
		Me.ctlAnnee.TabIndex = 12
		Me.ctlAnnee.Titre = "Exercice comptable"
		'
		'ctlOrganisme
		'
		Me.ctlOrganisme.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.NoBackground
		Me.ctlOrganisme.DisplayMode = Lordaren.Winforms.Krypton.Controls.CtlOrganismeDisplayMode.LibelleLong
		Me.ctlOrganisme.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.ctlOrganisme.LoadMode = Lordaren.Winforms.Krypton.Controls.CtlOrganismeLoadMode.UtiliserContexteSecurite
		Me.ctlOrganisme.Location = New System.Drawing.Point(7, 33)
		Me.ctlOrganisme.Name = "ctlOrganisme"
		Me.ctlOrganisme.Organisme = Nothing
		Me.ctlOrganisme.Size = New System.Drawing.Size(147, 18)
		Me.ctlOrganisme.TabIndex = 11
		'
		'KryptonLabel1
		'
		Me.KryptonLabel1.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
		Me.KryptonLabel1.Location = New System.Drawing.Point(3, 3)
		Me.KryptonLabel1.Name = "KryptonLabel1"
		Me.KryptonLabel1.Size = New System.Drawing.Size(187, 24)
		Me.KryptonLabel1.TabIndex = 8
		Me.KryptonLabel1.Values.Text = "Paramètres généraux"
		'
		'KryptonGroup2
		'
		Me.KryptonGroup2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
			Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.KryptonGroup2.Location = New System.Drawing.Point(2, 156)
		Me.KryptonGroup2.Name = "KryptonGroup2"
		'
		'KryptonGroup2.Panel
		'
		Me.KryptonGroup2.Panel.Controls.Add(Me.ucMajLotPaiements)
		Me.KryptonGroup2.Panel.Controls.Add(Me.KryptonLabel2)
		Me.KryptonGroup2.Panel.Controls.Add(Me.dGrid_Bordereaux)
		Me.KryptonGroup2.Size = New System.Drawing.Size(619, 355)
		Me.KryptonGroup2.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
			Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
			Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
		Me.KryptonGroup2.StateCommon.Border.Rounding = 7
		Me.KryptonGroup2.TabIndex = 5
		'
		'ucMajLotPaiements
		'
		Me.ucMajLotPaiements.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.ucMajLotPaiements.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.NoBackground
		Me.ucMajLotPaiements.CodeAnnee = ""
		Me.ucMajLotPaiements.CodeOrganisme = ""
		Me.ucMajLotPaiements.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.ucMajLotPaiements.Location = New System.Drawing.Point(3, 179)
		Me.ucMajLotPaiements.Name = "ucMajLotPaiements"
		Me.ucMajLotPaiements.Size = New System.Drawing.Size(605, 167)
		Me.ucMajLotPaiements.TabIndex = 10
		'
		'KryptonLabel2
		'
		Me.KryptonLabel2.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
		Me.KryptonLabel2.Location = New System.Drawing.Point(3, 3)
		Me.KryptonLabel2.Name = "KryptonLabel2"
		Me.KryptonLabel2.Size = New System.Drawing.Size(233, 24)
		Me.KryptonLabel2.TabIndex = 9
		Me.KryptonLabel2.Values.Text = "Liste des lots de paiements"
		'
		'GestLotsPaiements
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BanniereImage = CType(resources.GetObject("$this.BanniereImage"), System.Drawing.Image)
		Me.BanniereTexte = "Cette fenêtre permet de gérer les lots de paiements transmis à la comptabilité. Do" & _
	"uble-cliquez sur un des lots pour le modifier."
		Me.BanniereTitre = "Gestion des lots de paiements"
		Me.ClientSize = New System.Drawing.Size(625, 541)
		Me.Controls.Add(Me.KryptonGroup2)
		Me.Controls.Add(Me.KryptonGroup1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MinimumSize = New System.Drawing.Size(620, 569)
		Me.Name = "GestLotsPaiements"
		Me.ShowBanniere = True
		Me.ShowStatusStrip = True
		Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Facturation - Gestion des lots de paiement"
		Me.Controls.SetChildIndex(Me.KryptonGroup1, 0)
		Me.Controls.SetChildIndex(Me.KryptonGroup2, 0)
		CType(Me.dGrid_Bordereaux, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.dBind_Lots, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).EndInit()
		Me.KryptonGroup1.Panel.ResumeLayout(False)
		Me.KryptonGroup1.Panel.PerformLayout()
		CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.KryptonGroup1.ResumeLayout(False)
		CType(Me.ctlAnnee, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.ctlOrganisme, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).EndInit()
		Me.KryptonGroup2.Panel.ResumeLayout(False)
		Me.KryptonGroup2.Panel.PerformLayout()
		CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).EndInit()
		Me.KryptonGroup2.ResumeLayout(False)
		CType(Me.ucMajLotPaiements, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub

    Private WithEvents Btn_Fermer As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents dBind_Lots As System.Windows.Forms.BindingSource
    Private WithEvents dGrid_Bordereaux As GallaTor.Winforms.Krypton.Controls.DataGridView
    Private WithEvents Col_DtEmission As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents KryptonGroup1 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonGroup2 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents KryptonLabel2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents ctlOrganisme As Lordaren.Winforms.Krypton.Controls.OrganismeSelector
    Private WithEvents ctlAnnee As GallaTor.Winforms.Krypton.Controls.AnneeSelector
    Private WithEvents ucMajLotPaiements As Lordaren.Facturation.Winforms.Krypton.Controls.CtlFactureMajLotPaiements
    Private WithEvents Col_LibNumOrdre As DataGridViewTextBoxColumn
    Private WithEvents colDateCreation As DataGridViewTextBoxColumn
    Private WithEvents Col_Libelle As DataGridViewTextBoxColumn
    Private WithEvents Col_Paiement_DtValidation As DataGridViewTextBoxColumn
    Private WithEvents Col_TotalTTC As DataGridViewTextBoxColumn
    Private WithEvents Col_NbPaiements As DataGridViewTextBoxColumn
End Class
End Namespace
