Namespace Facturation.Winforms.Krypton.Forms.GestionCotisation
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public NotInheritable Class ValidePaiementBordereau
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas avec l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ValidePaiementBordereau))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.Label4 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.Label2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.Label1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.ctlAnnee = New GallaTor.Winforms.Krypton.Controls.AnneeSelector
        Me.ctlOrganisme = New Lordaren.Winforms.Krypton.Controls.OrganismeSelector
        Me.Btn_ChangerMode = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.cmbModePaiement = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox
        Me.Btn_ValiderMode = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.Btn_Fermer = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.dGrid_Cotisations = New GallaTor.Winforms.Krypton.Controls.DataGridView
        Me.LibNumOrdre = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.NumTiers = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Paiement_DtValidation = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Paiement_LibTypeValidation = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.LibStatutCourt = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.NomDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Commune = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.TotalTTC = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Paiement_MontantPaye = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ResteAPayer = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dBindFactures = New System.Windows.Forms.BindingSource(Me.components)
        Me.KryptonGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonGroup
        Me.cmbTypeCotisation = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox
        Me.cmbEspece = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox
        Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.KryptonGroup2 = New ComponentFactory.Krypton.Toolkit.KryptonGroup
        Me.grpRecherche = New ComponentFactory.Krypton.Toolkit.KryptonGroupBox
        Me.btnRechNomErase = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.PictureBox3 = New System.Windows.Forms.PictureBox
        Me.txtRechercheNom = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox
        Me.btnRechNomUp = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.btnRechNomDown = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.KryptonLabel4 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.txtNbValides = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.KryptonLabel3 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.txtLectureCodeBarre = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox
        Me.KryptonLabel2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ctlAnnee, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ctlOrganisme, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbModePaiement, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dGrid_Cotisations, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dBindFactures, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonGroup1.Panel.SuspendLayout()
        Me.KryptonGroup1.SuspendLayout()
        CType(Me.cmbTypeCotisation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbEspece, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonGroup2.Panel.SuspendLayout()
        Me.KryptonGroup2.SuspendLayout()
        CType(Me.grpRecherche, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpRecherche.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpRecherche.Panel.SuspendLayout()
        Me.grpRecherche.SuspendLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtRechercheNom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtNbValides, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtLectureCodeBarre, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(63, 55)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(469, 16)
        Me.Label4.TabIndex = 3
        Me.Label4.Values.Text = "3 - Pour ôter la validation d'une cotisation, double-cliquez à nouveau sur la lign" & _
            "e du tableau."
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(63, 41)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(413, 16)
        Me.Label2.TabIndex = 2
        Me.Label2.Values.Text = "2 - Pour valider une cotisation, double-cliquez sur la ligne du tableau ci-dessous" & _
            "."
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(63, 27)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(395, 16)
        Me.Label1.TabIndex = 1
        Me.Label1.Values.Text = "1 - Validez ci-dessus le mode paiement et l'année que vous souhaitez traiter."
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
        'ctlAnnee
        '
        Me.ctlAnnee.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
        Me.ctlAnnee.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlAnnee.Location = New System.Drawing.Point(155, 28)
        Me.ctlAnnee.Name = "ctlAnnee"
        Me.ctlAnnee.Size = New System.Drawing.Size(169, 18)
        Me.ctlAnnee.TabIndex = 2
        Me.ctlAnnee.Titre = "Cotisation de l'année"
        '
        'ctlOrganisme
        '
        Me.ctlOrganisme.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
        Me.ctlOrganisme.Comptabilite = Nothing
        Me.ctlOrganisme.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlOrganisme.LoadMode = Lordaren.Winforms.Krypton.Controls.CtlOrganismeLoadMode.UtiliserContexteSecurite
        Me.ctlOrganisme.Location = New System.Drawing.Point(2, 28)
        Me.ctlOrganisme.Name = "ctlOrganisme"
        Me.ctlOrganisme.Organisme = Nothing
        Me.ctlOrganisme.Size = New System.Drawing.Size(147, 18)
        Me.ctlOrganisme.TabIndex = 1
        '
        'Btn_ChangerMode
        '
        Me.Btn_ChangerMode.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_ChangerMode.Location = New System.Drawing.Point(765, 55)
        Me.Btn_ChangerMode.Name = "Btn_ChangerMode"
        Me.Btn_ChangerMode.Size = New System.Drawing.Size(189, 26)
        Me.Btn_ChangerMode.TabIndex = 10
        Me.Btn_ChangerMode.Values.Image = CType(resources.GetObject("Btn_ChangerMode.Values.Image"), System.Drawing.Image)
        Me.Btn_ChangerMode.Values.Text = "Changer de mode de paiement"
        '
        'cmbModePaiement
        '
        Me.cmbModePaiement.BackColor = System.Drawing.Color.White
        Me.cmbModePaiement.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
        Me.cmbModePaiement.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.cmbModePaiement.Location = New System.Drawing.Point(6, 59)
        Me.cmbModePaiement.Name = "cmbModePaiement"
        Me.cmbModePaiement.Size = New System.Drawing.Size(254, 18)
        Me.cmbModePaiement.TabIndex = 8
        Me.cmbModePaiement.Titre = "Mode de paiement"
        '
        'Btn_ValiderMode
        '
        Me.Btn_ValiderMode.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_ValiderMode.Location = New System.Drawing.Point(573, 55)
        Me.Btn_ValiderMode.Name = "Btn_ValiderMode"
        Me.Btn_ValiderMode.Size = New System.Drawing.Size(186, 26)
        Me.Btn_ValiderMode.TabIndex = 9
        Me.Btn_ValiderMode.Values.Image = CType(resources.GetObject("Btn_ValiderMode.Values.Image"), System.Drawing.Image)
        Me.Btn_ValiderMode.Values.Text = "Valider ce mode de paiement"
        '
        'Btn_Fermer
        '
        Me.Btn_Fermer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Fermer.Location = New System.Drawing.Point(884, 24)
        Me.Btn_Fermer.Name = "Btn_Fermer"
        Me.Btn_Fermer.Size = New System.Drawing.Size(70, 26)
        Me.Btn_Fermer.TabIndex = 11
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
        Me.dGrid_Cotisations.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dGrid_Cotisations.AutoGenerateColumns = False
        Me.dGrid_Cotisations.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.LibNumOrdre, Me.NumTiers, Me.Paiement_DtValidation, Me.Paiement_LibTypeValidation, Me.LibStatutCourt, Me.NomDataGridViewTextBoxColumn, Me.Commune, Me.TotalTTC, Me.Paiement_MontantPaye, Me.ResteAPayer})
        Me.dGrid_Cotisations.DataSource = Me.dBindFactures
        Me.dGrid_Cotisations.DisableContextMenu = False
        Me.dGrid_Cotisations.DisableTopLeftMenu = False
        Me.dGrid_Cotisations.Location = New System.Drawing.Point(1, 146)
        Me.dGrid_Cotisations.MultiSelect = False
        Me.dGrid_Cotisations.Name = "dGrid_Cotisations"
        Me.dGrid_Cotisations.ReadOnly = True
        Me.dGrid_Cotisations.RowHeadersWidth = 20
        Me.dGrid_Cotisations.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dGrid_Cotisations.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dGrid_Cotisations.Size = New System.Drawing.Size(953, 245)
        Me.dGrid_Cotisations.TabIndex = 4
        '
        'LibNumOrdre
        '
        Me.LibNumOrdre.DataPropertyName = "LibelleNumeroOrdre"
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.LibNumOrdre.DefaultCellStyle = DataGridViewCellStyle2
        Me.LibNumOrdre.FillWeight = 70.0!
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
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.NumTiers.DefaultCellStyle = DataGridViewCellStyle7
        Me.NumTiers.FillWeight = 80.0!
        Me.NumTiers.Frozen = True
        Me.NumTiers.HeaderText = "N° Tiers"
        Me.NumTiers.Name = "NumTiers"
        Me.NumTiers.ReadOnly = True
        Me.NumTiers.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.NumTiers.Width = 80
        '
        'Paiement_DtValidation
        '
        Me.Paiement_DtValidation.DataPropertyName = "PaiementLibelleDateValidation"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Paiement_DtValidation.DefaultCellStyle = DataGridViewCellStyle3
        Me.Paiement_DtValidation.Frozen = True
        Me.Paiement_DtValidation.HeaderText = "Dt. valid."
        Me.Paiement_DtValidation.Name = "Paiement_DtValidation"
        Me.Paiement_DtValidation.ReadOnly = True
        Me.Paiement_DtValidation.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Paiement_DtValidation.ToolTipText = "Date de validation"
        Me.Paiement_DtValidation.Width = 120
        '
        'Paiement_LibTypeValidation
        '
        Me.Paiement_LibTypeValidation.DataPropertyName = "PaiementLibelleTypeValidation"
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Paiement_LibTypeValidation.DefaultCellStyle = DataGridViewCellStyle4
        Me.Paiement_LibTypeValidation.Frozen = True
        Me.Paiement_LibTypeValidation.HeaderText = "Mode"
        Me.Paiement_LibTypeValidation.Name = "Paiement_LibTypeValidation"
        Me.Paiement_LibTypeValidation.ReadOnly = True
        Me.Paiement_LibTypeValidation.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Paiement_LibTypeValidation.ToolTipText = "Mode de paiment"
        '
        'LibStatutCourt
        '
        Me.LibStatutCourt.DataPropertyName = "LibelleStatutCourt"
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.LibStatutCourt.DefaultCellStyle = DataGridViewCellStyle5
        Me.LibStatutCourt.FillWeight = 80.0!
        Me.LibStatutCourt.Frozen = True
        Me.LibStatutCourt.HeaderText = "Statut"
        Me.LibStatutCourt.Name = "LibStatutCourt"
        Me.LibStatutCourt.ReadOnly = True
        Me.LibStatutCourt.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.LibStatutCourt.Width = 80
        '
        'NomDataGridViewTextBoxColumn
        '
        Me.NomDataGridViewTextBoxColumn.DataPropertyName = "Destinataire1"
        Me.NomDataGridViewTextBoxColumn.FillWeight = 200.0!
        Me.NomDataGridViewTextBoxColumn.HeaderText = "Nom"
        Me.NomDataGridViewTextBoxColumn.Name = "NomDataGridViewTextBoxColumn"
        Me.NomDataGridViewTextBoxColumn.ReadOnly = True
        Me.NomDataGridViewTextBoxColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.NomDataGridViewTextBoxColumn.Width = 200
        '
        'Commune
        '
        Me.Commune.DataPropertyName = "Commune"
        Me.Commune.FillWeight = 150.0!
        Me.Commune.HeaderText = "Commune"
        Me.Commune.Name = "Commune"
        Me.Commune.ReadOnly = True
        Me.Commune.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Commune.Width = 150
        '
        'TotalTTC
        '
        Me.TotalTTC.DataPropertyName = "LibelleNetTtc"
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle6.Format = "C2"
        Me.TotalTTC.DefaultCellStyle = DataGridViewCellStyle6
        Me.TotalTTC.FillWeight = 80.0!
        Me.TotalTTC.HeaderText = "Total TTC"
        Me.TotalTTC.Name = "TotalTTC"
        Me.TotalTTC.ReadOnly = True
        Me.TotalTTC.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.TotalTTC.Width = 80
        '
        'Paiement_MontantPaye
        '
        Me.Paiement_MontantPaye.DataPropertyName = "PaiementMontantPayeValidation"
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
        'dBindFactures
        '
        Me.dBindFactures.AllowNew = False
        Me.dBindFactures.DataSource = GetType(Lordaren.Facturation.Objets.FactureValidationForBordereau)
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
        Me.KryptonGroup1.Panel.Controls.Add(Me.cmbTypeCotisation)
        Me.KryptonGroup1.Panel.Controls.Add(Me.cmbEspece)
        Me.KryptonGroup1.Panel.Controls.Add(Me.KryptonLabel1)
        Me.KryptonGroup1.Panel.Controls.Add(Me.ctlAnnee)
        Me.KryptonGroup1.Panel.Controls.Add(Me.ctlOrganisme)
        Me.KryptonGroup1.Panel.Controls.Add(Me.Btn_Fermer)
        Me.KryptonGroup1.Panel.Controls.Add(Me.Btn_ChangerMode)
        Me.KryptonGroup1.Panel.Controls.Add(Me.Btn_ValiderMode)
        Me.KryptonGroup1.Panel.Controls.Add(Me.cmbModePaiement)
        Me.KryptonGroup1.Size = New System.Drawing.Size(963, 94)
        Me.KryptonGroup1.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.KryptonGroup1.StateCommon.Border.Rounding = 7
        Me.KryptonGroup1.TabIndex = 0
        '
        'cmbTypeCotisation
        '
        Me.cmbTypeCotisation.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
        Me.cmbTypeCotisation.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.cmbTypeCotisation.Location = New System.Drawing.Point(500, 28)
        Me.cmbTypeCotisation.Name = "cmbTypeCotisation"
        Me.cmbTypeCotisation.Size = New System.Drawing.Size(378, 18)
        Me.cmbTypeCotisation.TabIndex = 6
        Me.cmbTypeCotisation.Titre = "Type"
        '
        'cmbEspece
        '
        Me.cmbEspece.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
        Me.cmbEspece.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.cmbEspece.Location = New System.Drawing.Point(331, 28)
        Me.cmbEspece.Name = "cmbEspece"
        Me.cmbEspece.Size = New System.Drawing.Size(163, 18)
        Me.cmbEspece.TabIndex = 4
        Me.cmbEspece.Titre = "Espèce"
        '
        'KryptonLabel1
        '
        Me.KryptonLabel1.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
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
        Me.KryptonGroup2.Location = New System.Drawing.Point(5, 110)
        Me.KryptonGroup2.Name = "KryptonGroup2"
        '
        'KryptonGroup2.Panel
        '
        Me.KryptonGroup2.Panel.Controls.Add(Me.grpRecherche)
        Me.KryptonGroup2.Panel.Controls.Add(Me.KryptonLabel4)
        Me.KryptonGroup2.Panel.Controls.Add(Me.txtNbValides)
        Me.KryptonGroup2.Panel.Controls.Add(Me.PictureBox2)
        Me.KryptonGroup2.Panel.Controls.Add(Me.KryptonLabel3)
        Me.KryptonGroup2.Panel.Controls.Add(Me.txtLectureCodeBarre)
        Me.KryptonGroup2.Panel.Controls.Add(Me.Label4)
        Me.KryptonGroup2.Panel.Controls.Add(Me.Label2)
        Me.KryptonGroup2.Panel.Controls.Add(Me.KryptonLabel2)
        Me.KryptonGroup2.Panel.Controls.Add(Me.Label1)
        Me.KryptonGroup2.Panel.Controls.Add(Me.dGrid_Cotisations)
        Me.KryptonGroup2.Panel.Controls.Add(Me.PictureBox1)
        Me.KryptonGroup2.Size = New System.Drawing.Size(963, 400)
        Me.KryptonGroup2.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.KryptonGroup2.StateCommon.Border.Rounding = 7
        Me.KryptonGroup2.TabIndex = 1
        '
        'grpRecherche
        '
        Me.grpRecherche.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpRecherche.GroupBackStyle = CType(19, ComponentFactory.Krypton.Toolkit.PaletteBackStyle)
        Me.grpRecherche.Location = New System.Drawing.Point(414, 82)
        Me.grpRecherche.Name = "grpRecherche"
        '
        'grpRecherche.Panel
        '
        Me.grpRecherche.Panel.Controls.Add(Me.btnRechNomErase)
        Me.grpRecherche.Panel.Controls.Add(Me.PictureBox3)
        Me.grpRecherche.Panel.Controls.Add(Me.txtRechercheNom)
        Me.grpRecherche.Panel.Controls.Add(Me.btnRechNomUp)
        Me.grpRecherche.Panel.Controls.Add(Me.btnRechNomDown)
        Me.grpRecherche.Size = New System.Drawing.Size(540, 58)
        Me.grpRecherche.TabIndex = 0
        Me.grpRecherche.Values.Heading = ""
        '
        'btnRechNomErase
        '
        Me.btnRechNomErase.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRechNomErase.Location = New System.Drawing.Point(443, 13)
        Me.btnRechNomErase.Name = "btnRechNomErase"
        Me.btnRechNomErase.Size = New System.Drawing.Size(26, 26)
        Me.btnRechNomErase.TabIndex = 3
        Me.btnRechNomErase.Values.Image = CType(resources.GetObject("btnRechNomErase.Values.Image"), System.Drawing.Image)
        Me.btnRechNomErase.Values.Text = ""
        '
        'PictureBox3
        '
        Me.PictureBox3.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox3.Image = CType(resources.GetObject("PictureBox3.Image"), System.Drawing.Image)
        Me.PictureBox3.Location = New System.Drawing.Point(1, 2)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(51, 48)
        Me.PictureBox3.TabIndex = 14
        Me.PictureBox3.TabStop = False
        '
        'txtRechercheNom
        '
        Me.txtRechercheNom.BackColor = System.Drawing.Color.White
        Me.txtRechercheNom.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
        Me.txtRechercheNom.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtRechercheNom.Font = New System.Drawing.Font("Arial Black", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRechercheNom.LabelText = "Localiser une cotisation avec un nom qui contient"
        Me.txtRechercheNom.Location = New System.Drawing.Point(58, 17)
        Me.txtRechercheNom.MaxLength = 100
        Me.txtRechercheNom.Name = "txtRechercheNom"
        Me.txtRechercheNom.Size = New System.Drawing.Size(374, 19)
        Me.txtRechercheNom.TabIndex = 0
        Me.txtRechercheNom.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtRechercheNom.TextBackColor = System.Drawing.Color.Empty
        '
        'btnRechNomUp
        '
        Me.btnRechNomUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRechNomUp.Location = New System.Drawing.Point(507, 13)
        Me.btnRechNomUp.Name = "btnRechNomUp"
        Me.btnRechNomUp.Size = New System.Drawing.Size(26, 26)
        Me.btnRechNomUp.TabIndex = 2
        Me.btnRechNomUp.Values.Image = CType(resources.GetObject("btnRechNomUp.Values.Image"), System.Drawing.Image)
        Me.btnRechNomUp.Values.Text = ""
        '
        'btnRechNomDown
        '
        Me.btnRechNomDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRechNomDown.Location = New System.Drawing.Point(475, 13)
        Me.btnRechNomDown.Name = "btnRechNomDown"
        Me.btnRechNomDown.Size = New System.Drawing.Size(26, 26)
        Me.btnRechNomDown.TabIndex = 1
        Me.btnRechNomDown.Values.Image = CType(resources.GetObject("btnRechNomDown.Values.Image"), System.Drawing.Image)
        Me.btnRechNomDown.Values.Text = ""
        '
        'KryptonLabel4
        '
        Me.KryptonLabel4.Location = New System.Drawing.Point(76, 67)
        Me.KryptonLabel4.Name = "KryptonLabel4"
        Me.KryptonLabel4.Size = New System.Drawing.Size(465, 16)
        Me.KryptonLabel4.TabIndex = 9
        Me.KryptonLabel4.Values.Text = "(Attention : il faut être dans le même mode que la validation que vous souhaitez " & _
            "supprimer)"
        '
        'txtNbValides
        '
        Me.txtNbValides.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
        Me.txtNbValides.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNbValides.LabelText = "Nombre de cotisations validées dans ce mode"
        Me.txtNbValides.Location = New System.Drawing.Point(2, 106)
        Me.txtNbValides.MaxLength = 32767
        Me.txtNbValides.Name = "txtNbValides"
        Me.txtNbValides.ReadOnly = True
        Me.txtNbValides.Size = New System.Drawing.Size(301, 19)
        Me.txtNbValides.TabIndex = 8
        Me.txtNbValides.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtNbValides.TextBackColor = System.Drawing.Color.Empty
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(632, 17)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(82, 54)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox2.TabIndex = 7
        Me.PictureBox2.TabStop = False
        '
        'KryptonLabel3
        '
        Me.KryptonLabel3.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
        Me.KryptonLabel3.Location = New System.Drawing.Point(565, 39)
        Me.KryptonLabel3.Name = "KryptonLabel3"
        Me.KryptonLabel3.Size = New System.Drawing.Size(39, 24)
        Me.KryptonLabel3.TabIndex = 6
        Me.KryptonLabel3.Values.Text = "OU"
        '
        'txtLectureCodeBarre
        '
        Me.txtLectureCodeBarre.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
        Me.txtLectureCodeBarre.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLectureCodeBarre.LabelText = "Lecture code-barres"
        Me.txtLectureCodeBarre.Location = New System.Drawing.Point(720, 36)
        Me.txtLectureCodeBarre.MaxLength = 22
        Me.txtLectureCodeBarre.Name = "txtLectureCodeBarre"
        Me.txtLectureCodeBarre.Size = New System.Drawing.Size(222, 19)
        Me.txtLectureCodeBarre.TabIndex = 5
        Me.txtLectureCodeBarre.TextBackColor = System.Drawing.Color.Empty
        '
        'KryptonLabel2
        '
        Me.KryptonLabel2.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
        Me.KryptonLabel2.Location = New System.Drawing.Point(3, 3)
        Me.KryptonLabel2.Name = "KryptonLabel2"
        Me.KryptonLabel2.Size = New System.Drawing.Size(176, 24)
        Me.KryptonLabel2.TabIndex = 0
        Me.KryptonLabel2.Values.Text = "Liste des cotisations"
        '
        'ValidePaiementBordereau
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(974, 535)
        Me.Controls.Add(Me.KryptonGroup2)
        Me.Controls.Add(Me.KryptonGroup1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(990, 574)
        Me.Name = "ValidePaiementBordereau"
        Me.ShowStatusStrip = True
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Facturation - Validation des cotisations pour bordereaux"
        Me.Controls.SetChildIndex(Me.KryptonGroup1, 0)
        Me.Controls.SetChildIndex(Me.KryptonGroup2, 0)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ctlAnnee, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ctlOrganisme, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbModePaiement, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dGrid_Cotisations, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dBindFactures, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup1.Panel.ResumeLayout(False)
        Me.KryptonGroup1.Panel.PerformLayout()
        CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup1.ResumeLayout(False)
        CType(Me.cmbTypeCotisation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbEspece, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup2.Panel.ResumeLayout(False)
        Me.KryptonGroup2.Panel.PerformLayout()
        CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup2.ResumeLayout(False)
        CType(Me.grpRecherche.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpRecherche.Panel.ResumeLayout(False)
        CType(Me.grpRecherche, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpRecherche.ResumeLayout(False)
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtRechercheNom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtNbValides, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtLectureCodeBarre, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents Btn_Fermer As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents dBindFactures As System.Windows.Forms.BindingSource
    Private WithEvents dGrid_Cotisations As GallaTor.Winforms.Krypton.Controls.DataGridView
    Private WithEvents Btn_ValiderMode As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents cmbModePaiement As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
    Private WithEvents Btn_ChangerMode As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents ctlOrganisme As Lordaren.Winforms.Krypton.Controls.OrganismeSelector
    Private WithEvents ctlAnnee As GallaTor.Winforms.Krypton.Controls.AnneeSelector
    Private WithEvents KryptonGroup1 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonGroup2 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents KryptonLabel2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents cmbTypeCotisation As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
    Private WithEvents cmbEspece As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
    Private WithEvents txtLectureCodeBarre As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents KryptonLabel3 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents txtNbValides As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents LibNumOrdre As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents NumTiers As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents Paiement_DtValidation As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents Paiement_LibTypeValidation As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents LibStatutCourt As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents NomDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents Commune As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents TotalTTC As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents Paiement_MontantPaye As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents ResteAPayer As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents Label4 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents Label2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents Label1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Private WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Private WithEvents txtRechercheNom As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents KryptonLabel4 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents btnRechNomDown As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents btnRechNomUp As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents grpRecherche As ComponentFactory.Krypton.Toolkit.KryptonGroupBox
    Private WithEvents btnRechNomErase As ComponentFactory.Krypton.Toolkit.KryptonButton

End Class
End Namespace
