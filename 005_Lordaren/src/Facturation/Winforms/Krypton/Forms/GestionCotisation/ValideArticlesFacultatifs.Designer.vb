Namespace Facturation.Winforms.Krypton.Forms.GestionCotisation
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public NotInheritable Class ValideArticlesFacultatifs
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ValideArticlesFacultatifs))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.KryptonLabel3 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.Label4 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.Label2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.Label1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.ctlAnnee = New GallaTor.Winforms.Krypton.Controls.AnneeSelector
        Me.ctlOrganisme = New Lordaren.Winforms.Krypton.Controls.OrganismeSelector
        Me.Btn_ChangerMode = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.Btn_ValiderMode = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.Btn_Fermer = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.dGrid_Cotisations = New GallaTor.Winforms.Krypton.Controls.DataGridView
        Me.LibNumOrdre = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.NumTiers = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.TotalTtcObligatoire = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.RajoutTtc = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.TotalTTC = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.NomDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Commune = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dBindCotisations = New System.Windows.Forms.BindingSource(Me.components)
        Me.KryptonGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonGroup
        Me.ck_ModeOterFacultatifs = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton
        Me.ck_ModeAjouterFacultatifs = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton
        Me.KryptonBorderEdge2 = New ComponentFactory.Krypton.Toolkit.KryptonBorderEdge
        Me.KryptonLabel4 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.KryptonBorderEdge1 = New ComponentFactory.Krypton.Toolkit.KryptonBorderEdge
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.cmbTypeCotisation = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox
        Me.txtLectureCodeBarre = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox
        Me.cmbEspece = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox
        Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.KryptonGroup2 = New ComponentFactory.Krypton.Toolkit.KryptonGroup
        Me.btnTraiterTout = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.KryptonLabel2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ctlAnnee, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ctlOrganisme, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dGrid_Cotisations, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dBindCotisations, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonGroup1.Panel.SuspendLayout()
        Me.KryptonGroup1.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbTypeCotisation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtLectureCodeBarre, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbEspece, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonGroup2.Panel.SuspendLayout()
        Me.KryptonGroup2.SuspendLayout()
        Me.SuspendLayout()
        '
        'KryptonLabel3
        '
        Me.KryptonLabel3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.KryptonLabel3.Location = New System.Drawing.Point(389, 82)
        Me.KryptonLabel3.Name = "KryptonLabel3"
        Me.KryptonLabel3.Size = New System.Drawing.Size(92, 16)
        Me.KryptonLabel3.TabIndex = 9
        Me.KryptonLabel3.Values.Text = "Mode par défaut"
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(6, 27)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(51, 48)
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(63, 55)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(525, 16)
        Me.Label4.TabIndex = 3
        Me.Label4.Values.Text = "3 - Pour ôter la prestation facultative d'une cotisation, double-cliquez à nouveau" & _
            " sur la ligne du tableau."
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(63, 41)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(559, 16)
        Me.Label2.TabIndex = 2
        Me.Label2.Values.Text = "2 - Pour ajouter les prestations facultatives à une cotisation, double-cliquez sur" & _
            " la ligne du tableau ci-dessous."
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(63, 27)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(353, 16)
        Me.Label1.TabIndex = 1
        Me.Label1.Values.Text = "1 - Validez ci-dessus le type de cotisation que vous souhaitez traiter."
        '
        'ctlAnnee
        '
        Me.ctlAnnee.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ctlAnnee.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Solid
        Me.ctlAnnee.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlAnnee.Location = New System.Drawing.Point(199, 28)
        Me.ctlAnnee.Name = "ctlAnnee"
        Me.ctlAnnee.Size = New System.Drawing.Size(169, 18)
        Me.ctlAnnee.TabIndex = 2
        Me.ctlAnnee.Titre = "Cotisation de l'année"
        '
        'ctlOrganisme
        '
        Me.ctlOrganisme.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ctlOrganisme.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Solid
        Me.ctlOrganisme.Comptabilite = Nothing
        Me.ctlOrganisme.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlOrganisme.LoadMode = Lordaren.Winforms.Krypton.Controls.CtlOrganismeLoadMode.UtiliserContexteSecurite
        Me.ctlOrganisme.Location = New System.Drawing.Point(2, 28)
        Me.ctlOrganisme.Name = "ctlOrganisme"
        Me.ctlOrganisme.Organisme = Nothing
        Me.ctlOrganisme.Size = New System.Drawing.Size(191, 18)
        Me.ctlOrganisme.TabIndex = 1
        '
        'Btn_ChangerMode
        '
        Me.Btn_ChangerMode.Location = New System.Drawing.Point(185, 79)
        Me.Btn_ChangerMode.Name = "Btn_ChangerMode"
        Me.Btn_ChangerMode.Size = New System.Drawing.Size(186, 26)
        Me.Btn_ChangerMode.TabIndex = 6
        Me.Btn_ChangerMode.Values.Image = CType(resources.GetObject("Btn_ChangerMode.Values.Image"), System.Drawing.Image)
        Me.Btn_ChangerMode.Values.Text = "Changer de mode de validation"
        '
        'Btn_ValiderMode
        '
        Me.Btn_ValiderMode.Location = New System.Drawing.Point(52, 79)
        Me.Btn_ValiderMode.Name = "Btn_ValiderMode"
        Me.Btn_ValiderMode.Size = New System.Drawing.Size(127, 26)
        Me.Btn_ValiderMode.TabIndex = 5
        Me.Btn_ValiderMode.Values.Image = CType(resources.GetObject("Btn_ValiderMode.Values.Image"), System.Drawing.Image)
        Me.Btn_ValiderMode.Values.Text = "Valider ce mode"
        '
        'Btn_Fermer
        '
        Me.Btn_Fermer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Fermer.Location = New System.Drawing.Point(655, 23)
        Me.Btn_Fermer.Name = "Btn_Fermer"
        Me.Btn_Fermer.Size = New System.Drawing.Size(105, 26)
        Me.Btn_Fermer.TabIndex = 12
        Me.Btn_Fermer.Values.Image = CType(resources.GetObject("Btn_Fermer.Values.Image"), System.Drawing.Image)
        Me.Btn_Fermer.Values.Text = "Fermer"
        '
        'dGrid_Cotisations
        '
        Me.dGrid_Cotisations.AllowUserToAddRows = False
        Me.dGrid_Cotisations.AllowUserToDeleteRows = False
        Me.dGrid_Cotisations.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(198, Byte), Integer))
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.White
        Me.dGrid_Cotisations.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dGrid_Cotisations.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dGrid_Cotisations.AutoGenerateColumns = False
        Me.dGrid_Cotisations.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.LibNumOrdre, Me.NumTiers, Me.TotalTtcObligatoire, Me.RajoutTtc, Me.TotalTTC, Me.NomDataGridViewTextBoxColumn, Me.Commune})
        Me.dGrid_Cotisations.DataSource = Me.dBindCotisations
        Me.dGrid_Cotisations.DisableContextMenu = False
        Me.dGrid_Cotisations.DisableTopLeftMenu = False
        Me.dGrid_Cotisations.Location = New System.Drawing.Point(1, 77)
        Me.dGrid_Cotisations.MultiSelect = False
        Me.dGrid_Cotisations.Name = "dGrid_Cotisations"
        Me.dGrid_Cotisations.ReadOnly = True
        Me.dGrid_Cotisations.RowHeadersWidth = 20
        Me.dGrid_Cotisations.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dGrid_Cotisations.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dGrid_Cotisations.Size = New System.Drawing.Size(759, 288)
        Me.dGrid_Cotisations.TabIndex = 4
        '
        'LibNumOrdre
        '
        Me.LibNumOrdre.DataPropertyName = "FactureLibelleNumeroOrdre"
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.LibNumOrdre.DefaultCellStyle = DataGridViewCellStyle2
        Me.LibNumOrdre.Frozen = True
        Me.LibNumOrdre.HeaderText = "N° ordre"
        Me.LibNumOrdre.Name = "LibNumOrdre"
        Me.LibNumOrdre.ReadOnly = True
        Me.LibNumOrdre.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.LibNumOrdre.ToolTipText = "N° d'ordre de la facture"
        Me.LibNumOrdre.Width = 70
        '
        'NumTiers
        '
        Me.NumTiers.DataPropertyName = "IdentifiantTiers"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.NumTiers.DefaultCellStyle = DataGridViewCellStyle3
        Me.NumTiers.FillWeight = 80.0!
        Me.NumTiers.Frozen = True
        Me.NumTiers.HeaderText = "N° Tiers"
        Me.NumTiers.Name = "NumTiers"
        Me.NumTiers.ReadOnly = True
        Me.NumTiers.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.NumTiers.Width = 80
        '
        'TotalTtcObligatoire
        '
        Me.TotalTtcObligatoire.DataPropertyName = "TotalTtcSansFacultatif"
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle4.Format = "C2"
        Me.TotalTtcObligatoire.DefaultCellStyle = DataGridViewCellStyle4
        Me.TotalTtcObligatoire.HeaderText = "Total TTC obl."
        Me.TotalTtcObligatoire.Name = "TotalTtcObligatoire"
        Me.TotalTtcObligatoire.ReadOnly = True
        Me.TotalTtcObligatoire.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.TotalTtcObligatoire.ToolTipText = "Total TTC obligatoire"
        '
        'RajoutTtc
        '
        Me.RajoutTtc.DataPropertyName = "LibelleAjoutTtcFacultatif"
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle5.Format = "C2"
        Me.RajoutTtc.DefaultCellStyle = DataGridViewCellStyle5
        Me.RajoutTtc.FillWeight = 80.0!
        Me.RajoutTtc.HeaderText = "Rajout TTC"
        Me.RajoutTtc.Name = "RajoutTtc"
        Me.RajoutTtc.ReadOnly = True
        Me.RajoutTtc.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.RajoutTtc.ToolTipText = "Montant facultatif rajouté"
        Me.RajoutTtc.Width = 80
        '
        'TotalTTC
        '
        Me.TotalTTC.DataPropertyName = "TotalTtc"
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle6.Format = "C2"
        Me.TotalTTC.DefaultCellStyle = DataGridViewCellStyle6
        Me.TotalTTC.HeaderText = "Total TTC payé"
        Me.TotalTTC.Name = "TotalTTC"
        Me.TotalTTC.ReadOnly = True
        Me.TotalTTC.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        '
        'NomDataGridViewTextBoxColumn
        '
        Me.NomDataGridViewTextBoxColumn.DataPropertyName = "FactureDestinataire1"
        Me.NomDataGridViewTextBoxColumn.FillWeight = 200.0!
        Me.NomDataGridViewTextBoxColumn.HeaderText = "Nom"
        Me.NomDataGridViewTextBoxColumn.Name = "NomDataGridViewTextBoxColumn"
        Me.NomDataGridViewTextBoxColumn.ReadOnly = True
        Me.NomDataGridViewTextBoxColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.NomDataGridViewTextBoxColumn.Width = 200
        '
        'Commune
        '
        Me.Commune.DataPropertyName = "FactureCommune"
        Me.Commune.FillWeight = 150.0!
        Me.Commune.HeaderText = "Commune"
        Me.Commune.Name = "Commune"
        Me.Commune.ReadOnly = True
        Me.Commune.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Commune.Width = 150
        '
        'dBindCotisations
        '
        Me.dBindCotisations.AllowNew = False
        Me.dBindCotisations.DataSource = GetType(Lordaren.Facturation.Objets.CotisationForValidationFacultatif)
        '
        'KryptonGroup1
        '
        Me.KryptonGroup1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.KryptonGroup1.Location = New System.Drawing.Point(5, 10)
        Me.KryptonGroup1.Name = "KryptonGroup1"
        '
        'KryptonGroup1.Panel
        '
        Me.KryptonGroup1.Panel.Controls.Add(Me.KryptonLabel3)
        Me.KryptonGroup1.Panel.Controls.Add(Me.ck_ModeOterFacultatifs)
        Me.KryptonGroup1.Panel.Controls.Add(Me.ck_ModeAjouterFacultatifs)
        Me.KryptonGroup1.Panel.Controls.Add(Me.KryptonBorderEdge2)
        Me.KryptonGroup1.Panel.Controls.Add(Me.KryptonLabel4)
        Me.KryptonGroup1.Panel.Controls.Add(Me.KryptonBorderEdge1)
        Me.KryptonGroup1.Panel.Controls.Add(Me.PictureBox2)
        Me.KryptonGroup1.Panel.Controls.Add(Me.Btn_ChangerMode)
        Me.KryptonGroup1.Panel.Controls.Add(Me.cmbTypeCotisation)
        Me.KryptonGroup1.Panel.Controls.Add(Me.txtLectureCodeBarre)
        Me.KryptonGroup1.Panel.Controls.Add(Me.Btn_ValiderMode)
        Me.KryptonGroup1.Panel.Controls.Add(Me.cmbEspece)
        Me.KryptonGroup1.Panel.Controls.Add(Me.KryptonLabel1)
        Me.KryptonGroup1.Panel.Controls.Add(Me.ctlAnnee)
        Me.KryptonGroup1.Panel.Controls.Add(Me.ctlOrganisme)
        Me.KryptonGroup1.Panel.Controls.Add(Me.Btn_Fermer)
        Me.KryptonGroup1.Size = New System.Drawing.Size(769, 120)
        Me.KryptonGroup1.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.KryptonGroup1.StateCommon.Border.Rounding = 7
        Me.KryptonGroup1.TabIndex = 0
        '
        'ck_ModeOterFacultatifs
        '
        Me.ck_ModeOterFacultatifs.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ck_ModeOterFacultatifs.Location = New System.Drawing.Point(482, 71)
        Me.ck_ModeOterFacultatifs.Name = "ck_ModeOterFacultatifs"
        Me.ck_ModeOterFacultatifs.Size = New System.Drawing.Size(152, 16)
        Me.ck_ModeOterFacultatifs.TabIndex = 10
        Me.ck_ModeOterFacultatifs.Values.Text = "Oter les articles facultatifs"
        '
        'ck_ModeAjouterFacultatifs
        '
        Me.ck_ModeAjouterFacultatifs.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ck_ModeAjouterFacultatifs.Checked = True
        Me.ck_ModeAjouterFacultatifs.Location = New System.Drawing.Point(482, 93)
        Me.ck_ModeAjouterFacultatifs.Name = "ck_ModeAjouterFacultatifs"
        Me.ck_ModeAjouterFacultatifs.Size = New System.Drawing.Size(166, 16)
        Me.ck_ModeAjouterFacultatifs.TabIndex = 11
        Me.ck_ModeAjouterFacultatifs.Values.Text = "Ajouter les articles facultatifs"
        '
        'KryptonBorderEdge2
        '
        Me.KryptonBorderEdge2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.KryptonBorderEdge2.Location = New System.Drawing.Point(648, 21)
        Me.KryptonBorderEdge2.Name = "KryptonBorderEdge2"
        Me.KryptonBorderEdge2.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.KryptonBorderEdge2.Size = New System.Drawing.Size(1, 80)
        Me.KryptonBorderEdge2.Text = "KryptonBorderEdge2"
        '
        'KryptonLabel4
        '
        Me.KryptonLabel4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.KryptonLabel4.Location = New System.Drawing.Point(389, 27)
        Me.KryptonLabel4.Name = "KryptonLabel4"
        Me.KryptonLabel4.Size = New System.Drawing.Size(106, 16)
        Me.KryptonLabel4.TabIndex = 7
        Me.KryptonLabel4.Values.Text = "Lecture code-barre"
        '
        'KryptonBorderEdge1
        '
        Me.KryptonBorderEdge1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.KryptonBorderEdge1.Location = New System.Drawing.Point(376, 21)
        Me.KryptonBorderEdge1.Name = "KryptonBorderEdge1"
        Me.KryptonBorderEdge1.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.KryptonBorderEdge1.Size = New System.Drawing.Size(1, 80)
        Me.KryptonBorderEdge1.Text = "KryptonBorderEdge1"
        '
        'PictureBox2
        '
        Me.PictureBox2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(515, 14)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(82, 54)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox2.TabIndex = 7
        Me.PictureBox2.TabStop = False
        '
        'cmbTypeCotisation
        '
        Me.cmbTypeCotisation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbTypeCotisation.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Solid
        Me.cmbTypeCotisation.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbTypeCotisation.Location = New System.Drawing.Point(159, 55)
        Me.cmbTypeCotisation.Name = "cmbTypeCotisation"
        Me.cmbTypeCotisation.Size = New System.Drawing.Size(209, 18)
        Me.cmbTypeCotisation.TabIndex = 4
        Me.cmbTypeCotisation.Titre = "Type"
        '
        'txtLectureCodeBarre
        '
        Me.txtLectureCodeBarre.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLectureCodeBarre.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Solid
        Me.txtLectureCodeBarre.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLectureCodeBarre.LabelText = "Lecture code-barres"
        Me.txtLectureCodeBarre.Location = New System.Drawing.Point(383, 49)
        Me.txtLectureCodeBarre.MaxLength = 22
        Me.txtLectureCodeBarre.Name = "txtLectureCodeBarre"
        Me.txtLectureCodeBarre.ShowLabel = False
        Me.txtLectureCodeBarre.Size = New System.Drawing.Size(120, 19)
        Me.txtLectureCodeBarre.TabIndex = 8
        Me.txtLectureCodeBarre.TextBackColor = System.Drawing.Color.Empty
        '
        'cmbEspece
        '
        Me.cmbEspece.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Solid
        Me.cmbEspece.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbEspece.Location = New System.Drawing.Point(6, 55)
        Me.cmbEspece.Name = "cmbEspece"
        Me.cmbEspece.Size = New System.Drawing.Size(147, 18)
        Me.cmbEspece.TabIndex = 3
        Me.cmbEspece.Titre = "Espèce"
        '
        'KryptonLabel1
        '
        Me.KryptonLabel1.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldPanel
        Me.KryptonLabel1.Location = New System.Drawing.Point(3, 3)
        Me.KryptonLabel1.Name = "KryptonLabel1"
        Me.KryptonLabel1.Size = New System.Drawing.Size(213, 24)
        Me.KryptonLabel1.TabIndex = 0
        Me.KryptonLabel1.Values.Text = "Paramètres de validation"
        '
        'KryptonGroup2
        '
        Me.KryptonGroup2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.KryptonGroup2.Location = New System.Drawing.Point(5, 136)
        Me.KryptonGroup2.Name = "KryptonGroup2"
        '
        'KryptonGroup2.Panel
        '
        Me.KryptonGroup2.Panel.Controls.Add(Me.btnTraiterTout)
        Me.KryptonGroup2.Panel.Controls.Add(Me.Label4)
        Me.KryptonGroup2.Panel.Controls.Add(Me.Label2)
        Me.KryptonGroup2.Panel.Controls.Add(Me.KryptonLabel2)
        Me.KryptonGroup2.Panel.Controls.Add(Me.Label1)
        Me.KryptonGroup2.Panel.Controls.Add(Me.dGrid_Cotisations)
        Me.KryptonGroup2.Panel.Controls.Add(Me.PictureBox1)
        Me.KryptonGroup2.Size = New System.Drawing.Size(769, 374)
        Me.KryptonGroup2.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.KryptonGroup2.StateCommon.Border.Rounding = 7
        Me.KryptonGroup2.TabIndex = 1
        '
        'btnTraiterTout
        '
        Me.btnTraiterTout.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnTraiterTout.Location = New System.Drawing.Point(450, 3)
        Me.btnTraiterTout.Name = "btnTraiterTout"
        Me.btnTraiterTout.Size = New System.Drawing.Size(310, 26)
        Me.btnTraiterTout.TabIndex = 5
        Me.btnTraiterTout.Values.Image = CType(resources.GetObject("btnTraiterTout.Values.Image"), System.Drawing.Image)
        Me.btnTraiterTout.Values.Text = "Traiter toutes les cotisations avec le mode sélectionné"
        '
        'KryptonLabel2
        '
        Me.KryptonLabel2.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldPanel
        Me.KryptonLabel2.Location = New System.Drawing.Point(3, 3)
        Me.KryptonLabel2.Name = "KryptonLabel2"
        Me.KryptonLabel2.Size = New System.Drawing.Size(176, 24)
        Me.KryptonLabel2.TabIndex = 0
        Me.KryptonLabel2.Values.Text = "Liste des cotisations"
        '
        'ValideArticlesFacultatifs
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(780, 535)
        Me.Controls.Add(Me.KryptonGroup2)
        Me.Controls.Add(Me.KryptonGroup1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(796, 574)
        Me.Name = "ValideArticlesFacultatifs"
        Me.ShowStatusStrip = True
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Facturation - Validation des prestations facultatives d'une cotisation"
        Me.Controls.SetChildIndex(Me.KryptonGroup1, 0)
        Me.Controls.SetChildIndex(Me.KryptonGroup2, 0)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ctlAnnee, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ctlOrganisme, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dGrid_Cotisations, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dBindCotisations, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup1.Panel.ResumeLayout(False)
        Me.KryptonGroup1.Panel.PerformLayout()
        CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup1.ResumeLayout(False)
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbTypeCotisation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtLectureCodeBarre, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbEspece, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup2.Panel.ResumeLayout(False)
        Me.KryptonGroup2.Panel.PerformLayout()
        CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents Btn_Fermer As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents dBindCotisations As System.Windows.Forms.BindingSource
    Private WithEvents dGrid_Cotisations As GallaTor.Winforms.Krypton.Controls.DataGridView
    Private WithEvents Btn_ValiderMode As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Btn_ChangerMode As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents ctlOrganisme As Lordaren.Winforms.Krypton.Controls.OrganismeSelector
    Private WithEvents ctlAnnee As GallaTor.Winforms.Krypton.Controls.AnneeSelector
    Private WithEvents KryptonGroup1 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonGroup2 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents KryptonLabel2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents txtLectureCodeBarre As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Private WithEvents cmbTypeCotisation As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
    Private WithEvents cmbEspece As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
    Private WithEvents KryptonBorderEdge2 As ComponentFactory.Krypton.Toolkit.KryptonBorderEdge
    Private WithEvents KryptonLabel4 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonBorderEdge1 As ComponentFactory.Krypton.Toolkit.KryptonBorderEdge
    Private WithEvents LibNumOrdre As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents NumTiers As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents TotalTtcObligatoire As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents RajoutTtc As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents TotalTTC As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents NomDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents Commune As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents ck_ModeOterFacultatifs As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
    Private WithEvents ck_ModeAjouterFacultatifs As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
    Private WithEvents Label4 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents Label2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents Label1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Private WithEvents KryptonLabel3 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents btnTraiterTout As ComponentFactory.Krypton.Toolkit.KryptonButton

End Class
End Namespace
