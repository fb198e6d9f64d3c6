Namespace Forms.Compta
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("WinformsDesigner", "1.0.0.0")> _
Partial Public NotInheritable Class ValidePaiementQualiac
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ValidePaiementQualiac))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Btn_ChangerMode = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.cmbModeVisualisation = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
        Me.Btn_ValiderMode = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Btn_Fermer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Btn_PrintListe = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.dGrid_Factures = New GallaTor.Winforms.Krypton.Controls.DataGridView()
        Me.ColFactureCleRDO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colDerniereDatePaiement = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LibStatutCourt = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NumTiers = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LibTypePrestation = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NomDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Commune = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TotalTTC = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Paiement_MontantPaye = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ResteAPayer = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dBind_Paiements = New System.Windows.Forms.BindingSource(Me.components)
        Me.KryptonGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
        Me.ctlAnnee = New GallaTor.Winforms.Krypton.Controls.AnneeSelector()
        Me.ctlOrganisme = New Lordaren.Winforms.Krypton.Controls.OrganismeSelector()
        Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonGroup2 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
        Me.grpMajEtatRestes = New GallaTor.Winforms.Krypton.Controls.GroupBoxPanel()
        Me.txtDtDernMajRestes = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.txtUserMajRestes = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.grpInfoUtilisation = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
        Me.lblGridFactures = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.cmbPrestation = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbModeVisualisation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dGrid_Factures, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dBind_Paiements, System.ComponentModel.ISupportInitialize).BeginInit()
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
        CType(Me.grpMajEtatRestes, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpMajEtatRestes.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpMajEtatRestes.Panel.SuspendLayout()
        Me.grpMajEtatRestes.SuspendLayout()
        CType(Me.txtDtDernMajRestes, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtUserMajRestes, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpInfoUtilisation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpInfoUtilisation.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpInfoUtilisation.Panel.SuspendLayout()
        Me.grpInfoUtilisation.SuspendLayout()
        CType(Me.cmbPrestation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(3, 3)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(48, 52)
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        '
        'Label1
        '
        Me.Label1.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.ToolTip
        Me.Label1.Location = New System.Drawing.Point(63, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(459, 43)
        Me.Label1.TabIndex = 2
        Me.Label1.Values.Text = resources.GetString("Label1.Values.Text")
        '
        'Btn_ChangerMode
        '
        Me.Btn_ChangerMode.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_ChangerMode.Location = New System.Drawing.Point(736, 60)
        Me.Btn_ChangerMode.Name = "Btn_ChangerMode"
        Me.Btn_ChangerMode.Size = New System.Drawing.Size(216, 26)
        Me.Btn_ChangerMode.TabIndex = 8
        Me.Btn_ChangerMode.Values.Image = CType(resources.GetObject("Btn_ChangerMode.Values.Image"), System.Drawing.Image)
        Me.Btn_ChangerMode.Values.Text = "Changer de mode de visualisation"
        '
        'cmbModeVisualisation
        '
        Me.cmbModeVisualisation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbModeVisualisation.BackColor = System.Drawing.Color.White
        Me.cmbModeVisualisation.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
        Me.cmbModeVisualisation.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbModeVisualisation.Location = New System.Drawing.Point(386, 31)
        Me.cmbModeVisualisation.Name = "cmbModeVisualisation"
        Me.cmbModeVisualisation.Size = New System.Drawing.Size(642, 18)
        Me.cmbModeVisualisation.TabIndex = 3
        Me.cmbModeVisualisation.Titre = "Mode de visualisation"
        '
        'Btn_ValiderMode
        '
        Me.Btn_ValiderMode.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_ValiderMode.Location = New System.Drawing.Point(541, 60)
        Me.Btn_ValiderMode.Name = "Btn_ValiderMode"
        Me.Btn_ValiderMode.Size = New System.Drawing.Size(189, 26)
        Me.Btn_ValiderMode.TabIndex = 4
        Me.Btn_ValiderMode.Values.Image = CType(resources.GetObject("Btn_ValiderMode.Values.Image"), System.Drawing.Image)
        Me.Btn_ValiderMode.Values.Text = "Valider ce mode de visualisation"
        '
        'Btn_Fermer
        '
        Me.Btn_Fermer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Fermer.Location = New System.Drawing.Point(958, 60)
        Me.Btn_Fermer.Name = "Btn_Fermer"
        Me.Btn_Fermer.Size = New System.Drawing.Size(70, 26)
        Me.Btn_Fermer.TabIndex = 5
        Me.Btn_Fermer.Values.Image = CType(resources.GetObject("Btn_Fermer.Values.Image"), System.Drawing.Image)
        Me.Btn_Fermer.Values.Text = "Fermer"
        '
        'Btn_PrintListe
        '
        Me.Btn_PrintListe.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_PrintListe.Location = New System.Drawing.Point(912, 341)
        Me.Btn_PrintListe.Name = "Btn_PrintListe"
        Me.Btn_PrintListe.Size = New System.Drawing.Size(115, 44)
        Me.Btn_PrintListe.TabIndex = 21
        Me.Btn_PrintListe.Values.Image = CType(resources.GetObject("Btn_PrintListe.Values.Image"), System.Drawing.Image)
        Me.Btn_PrintListe.Values.Text = "Imprimer la liste"
        '
        'dGrid_Factures
        '
        Me.dGrid_Factures.AllowUserToAddRows = False
        Me.dGrid_Factures.AllowUserToDeleteRows = False
        Me.dGrid_Factures.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.FromArgb(49, 105, 198)
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.White
        Me.dGrid_Factures.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dGrid_Factures.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dGrid_Factures.AutoGenerateColumns = False
        Me.dGrid_Factures.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColFactureCleRDO, Me.colDerniereDatePaiement, Me.LibStatutCourt, Me.NumTiers, Me.LibTypePrestation, Me.NomDataGridViewTextBoxColumn, Me.Commune, Me.TotalTTC, Me.Paiement_MontantPaye, Me.ResteAPayer})
        Me.dGrid_Factures.DataSource = Me.dBind_Paiements
        Me.dGrid_Factures.DisableContextMenu = False
        Me.dGrid_Factures.DisableTopLeftMenu = False
        Me.dGrid_Factures.Location = New System.Drawing.Point(6, 75)
        Me.dGrid_Factures.MultiSelect = False
        Me.dGrid_Factures.Name = "dGrid_Factures"
        Me.dGrid_Factures.ReadOnly = True
        Me.dGrid_Factures.RowHeadersWidth = 20
        Me.dGrid_Factures.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dGrid_Factures.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dGrid_Factures.Size = New System.Drawing.Size(1021, 260)
        Me.dGrid_Factures.TabIndex = 0
        '
        'ColFactureCleRDO
        '
        Me.ColFactureCleRDO.DataPropertyName = "FactureCleRDO"
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.ColFactureCleRDO.DefaultCellStyle = DataGridViewCellStyle2
        Me.ColFactureCleRDO.FillWeight = 250.0!
        Me.ColFactureCleRDO.Frozen = True
        Me.ColFactureCleRDO.HeaderText = "Clé RDO Bellemex"
        Me.ColFactureCleRDO.Name = "ColFactureCleRDO"
        Me.ColFactureCleRDO.ReadOnly = True
        Me.ColFactureCleRDO.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ColFactureCleRDO.ToolTipText = "Clé RDO Bellemex rattachée à la facture"
        Me.ColFactureCleRDO.Width = 250
        '
        'colDerniereDatePaiement
        '
        Me.colDerniereDatePaiement.DataPropertyName = "DerniereDatePaiement"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.colDerniereDatePaiement.DefaultCellStyle = DataGridViewCellStyle3
        Me.colDerniereDatePaiement.FillWeight = 90.0!
        Me.colDerniereDatePaiement.Frozen = True
        Me.colDerniereDatePaiement.HeaderText = "Dt. paiement"
        Me.colDerniereDatePaiement.Name = "colDerniereDatePaiement"
        Me.colDerniereDatePaiement.ReadOnly = True
        Me.colDerniereDatePaiement.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.colDerniereDatePaiement.ToolTipText = "Date de paiement"
        Me.colDerniereDatePaiement.Width = 90
        '
        'LibStatutCourt
        '
        Me.LibStatutCourt.DataPropertyName = "LibelleStatutCourt"
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.LibStatutCourt.DefaultCellStyle = DataGridViewCellStyle4
        Me.LibStatutCourt.FillWeight = 80.0!
        Me.LibStatutCourt.Frozen = True
        Me.LibStatutCourt.HeaderText = "Statut"
        Me.LibStatutCourt.Name = "LibStatutCourt"
        Me.LibStatutCourt.ReadOnly = True
        Me.LibStatutCourt.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.LibStatutCourt.Width = 80
        '
        'NumTiers
        '
        Me.NumTiers.DataPropertyName = "IdentifiantTiers"
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.NumTiers.DefaultCellStyle = DataGridViewCellStyle5
        Me.NumTiers.FillWeight = 80.0!
        Me.NumTiers.Frozen = True
        Me.NumTiers.HeaderText = "N° Tiers"
        Me.NumTiers.Name = "NumTiers"
        Me.NumTiers.ReadOnly = True
        Me.NumTiers.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.NumTiers.Width = 80
        '
        'LibTypePrestation
        '
        Me.LibTypePrestation.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.LibTypePrestation.DataPropertyName = "LibelleTypePrestation"
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.LibTypePrestation.DefaultCellStyle = DataGridViewCellStyle6
        Me.LibTypePrestation.Frozen = True
        Me.LibTypePrestation.HeaderText = "Type facture"
        Me.LibTypePrestation.Name = "LibTypePrestation"
        Me.LibTypePrestation.ReadOnly = True
        Me.LibTypePrestation.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.LibTypePrestation.Width = 96
        '
        'NomDataGridViewTextBoxColumn
        '
        Me.NomDataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.NomDataGridViewTextBoxColumn.DataPropertyName = "DenominationTiers"
        Me.NomDataGridViewTextBoxColumn.FillWeight = 200.0!
        Me.NomDataGridViewTextBoxColumn.HeaderText = "Nom"
        Me.NomDataGridViewTextBoxColumn.Name = "NomDataGridViewTextBoxColumn"
        Me.NomDataGridViewTextBoxColumn.ReadOnly = True
        Me.NomDataGridViewTextBoxColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.NomDataGridViewTextBoxColumn.Width = 58
        '
        'Commune
        '
        Me.Commune.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.Commune.DataPropertyName = "CommuneTiers"
        Me.Commune.FillWeight = 150.0!
        Me.Commune.HeaderText = "Commune"
        Me.Commune.Name = "Commune"
        Me.Commune.ReadOnly = True
        Me.Commune.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Commune.Width = 83
        '
        'TotalTTC
        '
        Me.TotalTTC.DataPropertyName = "LibelleTotalTtc"
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.TotalTTC.DefaultCellStyle = DataGridViewCellStyle7
        Me.TotalTTC.FillWeight = 80.0!
        Me.TotalTTC.HeaderText = "Total TTC"
        Me.TotalTTC.Name = "TotalTTC"
        Me.TotalTTC.ReadOnly = True
        Me.TotalTTC.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.TotalTTC.Width = 80
        '
        'Paiement_MontantPaye
        '
        Me.Paiement_MontantPaye.DataPropertyName = "TotalPaye"
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle8.Format = "C2"
        Me.Paiement_MontantPaye.DefaultCellStyle = DataGridViewCellStyle8
        Me.Paiement_MontantPaye.FillWeight = 80.0!
        Me.Paiement_MontantPaye.HeaderText = "Paye"
        Me.Paiement_MontantPaye.Name = "Paiement_MontantPaye"
        Me.Paiement_MontantPaye.ReadOnly = True
        Me.Paiement_MontantPaye.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Paiement_MontantPaye.ToolTipText = "Somme payée"
        Me.Paiement_MontantPaye.Width = 80
        '
        'ResteAPayer
        '
        Me.ResteAPayer.DataPropertyName = "RestePayer"
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle9.Format = "C2"
        Me.ResteAPayer.DefaultCellStyle = DataGridViewCellStyle9
        Me.ResteAPayer.FillWeight = 80.0!
        Me.ResteAPayer.HeaderText = "Reste"
        Me.ResteAPayer.Name = "ResteAPayer"
        Me.ResteAPayer.ReadOnly = True
        Me.ResteAPayer.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ResteAPayer.ToolTipText = "Reste à payer"
        Me.ResteAPayer.Width = 80
        '
        'dBind_Paiements
        '
        Me.dBind_Paiements.AllowNew = False
        Me.dBind_Paiements.DataSource = GetType(Lordaren.Facturation.Objets.FacturePaiementBellemex)
        '
        'KryptonGroup1
        '
        Me.KryptonGroup1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.KryptonGroup1.Location = New System.Drawing.Point(2, 6)
        Me.KryptonGroup1.Name = "KryptonGroup1"
        '
        'KryptonGroup1.Panel
        '
        Me.KryptonGroup1.Panel.Controls.Add(Me.cmbPrestation)
        Me.KryptonGroup1.Panel.Controls.Add(Me.ctlAnnee)
        Me.KryptonGroup1.Panel.Controls.Add(Me.ctlOrganisme)
        Me.KryptonGroup1.Panel.Controls.Add(Me.KryptonLabel1)
        Me.KryptonGroup1.Panel.Controls.Add(Me.Btn_ChangerMode)
        Me.KryptonGroup1.Panel.Controls.Add(Me.Btn_Fermer)
        Me.KryptonGroup1.Panel.Controls.Add(Me.Btn_ValiderMode)
        Me.KryptonGroup1.Panel.Controls.Add(Me.cmbModeVisualisation)
        Me.KryptonGroup1.Size = New System.Drawing.Size(1042, 98)
        Me.KryptonGroup1.StateCommon.Border.DrawBorders = ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.All
        Me.KryptonGroup1.StateCommon.Border.Rounding = 7
        Me.KryptonGroup1.TabIndex = 3
        '
        'ctlAnnee
        '
        Me.ctlAnnee.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
        Me.ctlAnnee.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlAnnee.Location = New System.Drawing.Point(157, 31)
        Me.ctlAnnee.Name = "ctlAnnee"
        Me.ctlAnnee.Size = New System.Drawing.Size(213, 18)
        Me.ctlAnnee.TabIndex = 11
        Me.ctlAnnee.Titre = "Titres de l'exercice comptable"
        '
        'ctlOrganisme
        '
        Me.ctlOrganisme.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
        Me.ctlOrganisme.Comptabilite = Nothing
        Me.ctlOrganisme.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlOrganisme.LoadMode = Lordaren.Winforms.Krypton.Controls.CtlOrganismeLoadMode.UtiliserContexteSecurite
        Me.ctlOrganisme.Location = New System.Drawing.Point(4, 31)
        Me.ctlOrganisme.Name = "ctlOrganisme"
        Me.ctlOrganisme.Organisme = Nothing
        Me.ctlOrganisme.Size = New System.Drawing.Size(147, 21)
        Me.ctlOrganisme.TabIndex = 10
        '
        'KryptonLabel1
        '
        Me.KryptonLabel1.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
        Me.KryptonLabel1.Location = New System.Drawing.Point(3, 3)
        Me.KryptonLabel1.Name = "KryptonLabel1"
        Me.KryptonLabel1.Size = New System.Drawing.Size(213, 24)
        Me.KryptonLabel1.TabIndex = 9
        Me.KryptonLabel1.Values.Text = "Paramètres de validation"
        '
        'KryptonGroup2
        '
        Me.KryptonGroup2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.KryptonGroup2.Location = New System.Drawing.Point(3, 110)
        Me.KryptonGroup2.Name = "KryptonGroup2"
        '
        'KryptonGroup2.Panel
        '
        Me.KryptonGroup2.Panel.Controls.Add(Me.grpMajEtatRestes)
        Me.KryptonGroup2.Panel.Controls.Add(Me.grpInfoUtilisation)
        Me.KryptonGroup2.Panel.Controls.Add(Me.lblGridFactures)
        Me.KryptonGroup2.Panel.Controls.Add(Me.Btn_PrintListe)
        Me.KryptonGroup2.Panel.Controls.Add(Me.dGrid_Factures)
        Me.KryptonGroup2.Size = New System.Drawing.Size(1041, 400)
        Me.KryptonGroup2.StateCommon.Border.DrawBorders = ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.All
        Me.KryptonGroup2.StateCommon.Border.Rounding = 7
        Me.KryptonGroup2.TabIndex = 4
        '
        'grpMajEtatRestes
        '
        Me.grpMajEtatRestes.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.grpMajEtatRestes.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
        Me.grpMajEtatRestes.Location = New System.Drawing.Point(6, 341)
        Me.grpMajEtatRestes.Name = "grpMajEtatRestes"
        '
        'grpMajEtatRestes.Panel
        '
        Me.grpMajEtatRestes.Panel.Controls.Add(Me.txtDtDernMajRestes)
        Me.grpMajEtatRestes.Panel.Controls.Add(Me.txtUserMajRestes)
        Me.grpMajEtatRestes.Size = New System.Drawing.Size(496, 43)
        Me.grpMajEtatRestes.TabIndex = 26
        Me.grpMajEtatRestes.Values.Heading = "Dernière synchronisation des paiements avec BELLEMEX"
        '
        'txtDtDernMajRestes
        '
        Me.txtDtDernMajRestes.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
        Me.txtDtDernMajRestes.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDtDernMajRestes.LabelText = "Date"
        Me.txtDtDernMajRestes.Location = New System.Drawing.Point(3, 3)
        Me.txtDtDernMajRestes.MaxLength = 32767
        Me.txtDtDernMajRestes.Name = "txtDtDernMajRestes"
        Me.txtDtDernMajRestes.ReadOnly = True
        Me.txtDtDernMajRestes.Size = New System.Drawing.Size(151, 19)
        Me.txtDtDernMajRestes.TabIndex = 12
        Me.txtDtDernMajRestes.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtDtDernMajRestes.TextBackColor = System.Drawing.Color.Empty
        '
        'txtUserMajRestes
        '
        Me.txtUserMajRestes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtUserMajRestes.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
        Me.txtUserMajRestes.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUserMajRestes.LabelText = "par"
        Me.txtUserMajRestes.Location = New System.Drawing.Point(160, 3)
        Me.txtUserMajRestes.MaxLength = 32767
        Me.txtUserMajRestes.Name = "txtUserMajRestes"
        Me.txtUserMajRestes.ReadOnly = True
        Me.txtUserMajRestes.Size = New System.Drawing.Size(329, 19)
        Me.txtUserMajRestes.TabIndex = 25
        Me.txtUserMajRestes.TextBackColor = System.Drawing.Color.Empty
        '
        'grpInfoUtilisation
        '
        Me.grpInfoUtilisation.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.grpInfoUtilisation.GroupBackStyle = ComponentFactory.Krypton.Toolkit.PaletteBackStyle.ControlToolTip
        Me.grpInfoUtilisation.GroupBorderStyle = ComponentFactory.Krypton.Toolkit.PaletteBorderStyle.ControlToolTip
        Me.grpInfoUtilisation.Location = New System.Drawing.Point(354, 3)
        Me.grpInfoUtilisation.Name = "grpInfoUtilisation"
        '
        'grpInfoUtilisation.Panel
        '
        Me.grpInfoUtilisation.Panel.Controls.Add(Me.Label1)
        Me.grpInfoUtilisation.Panel.Controls.Add(Me.PictureBox1)
        Me.grpInfoUtilisation.Size = New System.Drawing.Size(529, 66)
        Me.grpInfoUtilisation.StateCommon.Border.DrawBorders = ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.All
        Me.grpInfoUtilisation.StateCommon.Border.Rounding = 7
        Me.grpInfoUtilisation.TabIndex = 24
        '
        'lblGridFactures
        '
        Me.lblGridFactures.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
        Me.lblGridFactures.Location = New System.Drawing.Point(3, 3)
        Me.lblGridFactures.Name = "lblGridFactures"
        Me.lblGridFactures.Size = New System.Drawing.Size(155, 24)
        Me.lblGridFactures.TabIndex = 22
        Me.lblGridFactures.Values.Text = "Liste des factures"
        '
        'cmbPrestation
        '
        Me.cmbPrestation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbPrestation.BackColor = System.Drawing.Color.White
        Me.cmbPrestation.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
        Me.cmbPrestation.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbPrestation.Location = New System.Drawing.Point(4, 60)
        Me.cmbPrestation.Name = "cmbPrestation"
        Me.cmbPrestation.Size = New System.Drawing.Size(510, 18)
        Me.cmbPrestation.TabIndex = 12
        Me.cmbPrestation.Titre = "Prestation"
        '
        'ValidePaiementQualiac
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1045, 535)
        Me.Controls.Add(Me.KryptonGroup2)
        Me.Controls.Add(Me.KryptonGroup1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(766, 569)
        Me.Name = "ValidePaiementQualiac"
        Me.ShowStatusStrip = True
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Facturation - Validation des paiments sur titre QUALIAC"
        Me.Controls.SetChildIndex(Me.KryptonGroup1, 0)
        Me.Controls.SetChildIndex(Me.KryptonGroup2, 0)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbModeVisualisation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dGrid_Factures, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dBind_Paiements, System.ComponentModel.ISupportInitialize).EndInit()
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
        CType(Me.grpMajEtatRestes.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpMajEtatRestes.Panel.ResumeLayout(False)
        CType(Me.grpMajEtatRestes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpMajEtatRestes.ResumeLayout(False)
        CType(Me.txtDtDernMajRestes, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtUserMajRestes, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpInfoUtilisation.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpInfoUtilisation.Panel.ResumeLayout(False)
        Me.grpInfoUtilisation.Panel.PerformLayout()
        CType(Me.grpInfoUtilisation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpInfoUtilisation.ResumeLayout(False)
        CType(Me.cmbPrestation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents Btn_Fermer As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents dBind_Paiements As System.Windows.Forms.BindingSource
    Private WithEvents dGrid_Factures As GallaTor.Winforms.Krypton.Controls.DataGridView
    Private WithEvents Btn_ValiderMode As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents cmbModeVisualisation As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
    Private WithEvents Btn_ChangerMode As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Btn_PrintListe As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents KryptonGroup1 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents KryptonGroup2 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents lblGridFactures As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents grpInfoUtilisation As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents ctlOrganisme As Lordaren.Winforms.Krypton.Controls.OrganismeSelector
    Private WithEvents ctlAnnee As GallaTor.Winforms.Krypton.Controls.AnneeSelector
    Private WithEvents grpMajEtatRestes As GallaTor.Winforms.Krypton.Controls.GroupBoxPanel
    Private WithEvents txtUserMajRestes As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents txtDtDernMajRestes As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents PictureBox1 As PictureBox
    Private WithEvents Label1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents ColFactureCleRDO As DataGridViewTextBoxColumn
    Friend WithEvents colDerniereDatePaiement As DataGridViewTextBoxColumn
    Friend WithEvents LibStatutCourt As DataGridViewTextBoxColumn
    Friend WithEvents NumTiers As DataGridViewTextBoxColumn
    Friend WithEvents LibTypePrestation As DataGridViewTextBoxColumn
    Friend WithEvents NomDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents Commune As DataGridViewTextBoxColumn
    Friend WithEvents TotalTTC As DataGridViewTextBoxColumn
    Friend WithEvents Paiement_MontantPaye As DataGridViewTextBoxColumn
    Friend WithEvents ResteAPayer As DataGridViewTextBoxColumn
    Private WithEvents cmbPrestation As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
End Class
End Namespace
