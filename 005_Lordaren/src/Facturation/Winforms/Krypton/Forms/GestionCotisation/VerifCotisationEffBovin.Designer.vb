Imports GallaTor.Winforms.Krypton.Controls
Imports GallaTor.Winforms.Krypton.Forms
Imports ComponentFactory.Krypton.Toolkit

Namespace Facturation.Winforms.Krypton.Forms.GestionCotisation
Partial NotInheritable Class VerifCotisationEffBovin
  Inherits BaseForm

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
  'Ne la modifiez pas à l'aide de l'éditeur de code.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(VerifCotisationEffBovin))
    Dim DataGridViewCellStyle31 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle32 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle33 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle34 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle35 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle36 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle37 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle38 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle39 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Me.Label1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
    Me.rd_FactDiffCalc = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
    Me.rd_CheptVide = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
    Me.rd_CotOK = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
    Me.Btn_Rechercher = New ComponentFactory.Krypton.Toolkit.KryptonButton()
    Me.Btn_Fermer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
    Me.hgrCotisations = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
    Me.dGridCotisations = New GallaTor.Winforms.Krypton.Controls.DataGridView()
    Me.KryptonGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
    Me.ckShowNonBovin = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
    Me.rd_AbonneElecSansMvtElec = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
    Me.rd_TxNotifElecNotEnough = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
    Me.txtModeSelection = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
    Me.cmbEspece = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
    Me.cmbTypeCotisation = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
    Me.ctlOrganisme = New Lordaren.Winforms.Krypton.Controls.OrganismeSelector()
    Me.ctlAnnee = New GallaTor.Winforms.Krypton.Controls.AnneeSelector()
    Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
    Me.cdAnnuleCotis = New ComponentFactory.Krypton.Toolkit.KryptonCommand()
    Me.cdOteAnnulationCotis = New ComponentFactory.Krypton.Toolkit.KryptonCommand()
    Me.cdRemise = New ComponentFactory.Krypton.Toolkit.KryptonCommand()
    Me.cdNoRemise = New ComponentFactory.Krypton.Toolkit.KryptonCommand()
    Me.cdRetirerEltsBovins = New ComponentFactory.Krypton.Toolkit.KryptonCommand()
    Me.cdRemettreEltsBovins = New ComponentFactory.Krypton.Toolkit.KryptonCommand()
    Me.dBindCotisations = New System.Windows.Forms.BindingSource(Me.components)
    Me.FactureAnnule = New System.Windows.Forms.DataGridViewCheckBoxColumn()
    Me.colEspeceRegroupement = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.Col_NombreBovins = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.Col_NbBovinsCalcule = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.DifferenceBovins = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.Col_NbBovinsDtJour = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.col_AvecAbonnementNotifElectronique = New System.Windows.Forms.DataGridViewCheckBoxColumn()
    Me.col_TauxNotifElectronique = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.col_AvecRemiseNotifElectronique = New System.Windows.Forms.DataGridViewCheckBoxColumn()
    Me.LibelleTypeFacture = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.TotalTtc = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.NumTiers = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.NomDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.CommuneDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.col_DerniereDtDebutBovins = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.DerniereDtFinBovins = New System.Windows.Forms.DataGridViewTextBoxColumn()
    CType(Me.hgrCotisations, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.hgrCotisations.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.hgrCotisations.Panel.SuspendLayout()
    Me.hgrCotisations.SuspendLayout()
    CType(Me.dGridCotisations, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.KryptonGroup1.Panel.SuspendLayout()
    Me.KryptonGroup1.SuspendLayout()
    CType(Me.txtModeSelection, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.cmbEspece, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.cmbTypeCotisation, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.ctlOrganisme, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.ctlAnnee, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.dBindCotisations, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'Label1
    '
    Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Bottom
    Me.Label1.Location = New System.Drawing.Point(107, 172)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(602, 16)
    Me.Label1.StateCommon.ShortText.Color1 = System.Drawing.Color.Red
    Me.Label1.TabIndex = 10
    Me.Label1.Values.Text = "Sont affichées uniquement les cotisations non mises en facturation. Double-clique" & _
    "z sur une cotisation pour la modifier."
    '
    'rd_FactDiffCalc
    '
    Me.rd_FactDiffCalc.Location = New System.Drawing.Point(9, 82)
    Me.rd_FactDiffCalc.Name = "rd_FactDiffCalc"
    Me.rd_FactDiffCalc.Size = New System.Drawing.Size(427, 16)
    Me.rd_FactDiffCalc.TabIndex = 6
    Me.rd_FactDiffCalc.Values.Text = "Voir les cotisations dont le nombre de bovins calculé est différent de celui fact" & _
    "uré"
    '
    'rd_CheptVide
    '
    Me.rd_CheptVide.Checked = True
    Me.rd_CheptVide.Location = New System.Drawing.Point(9, 60)
    Me.rd_CheptVide.Name = "rd_CheptVide"
    Me.rd_CheptVide.Size = New System.Drawing.Size(280, 16)
    Me.rd_CheptVide.TabIndex = 5
    Me.rd_CheptVide.Values.Text = "Voir les cotisations des cheptels actuellement vides"
    '
    'rd_CotOK
    '
    Me.rd_CotOK.Location = New System.Drawing.Point(9, 150)
    Me.rd_CotOK.Name = "rd_CotOK"
    Me.rd_CotOK.Size = New System.Drawing.Size(136, 16)
    Me.rd_CotOK.TabIndex = 9
    Me.rd_CotOK.Values.Text = "Voir les cotisations OK"
    '
    'Btn_Rechercher
    '
    Me.Btn_Rechercher.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Btn_Rechercher.Enabled = False
    Me.Btn_Rechercher.Location = New System.Drawing.Point(574, 108)
    Me.Btn_Rechercher.Name = "Btn_Rechercher"
    Me.Btn_Rechercher.Size = New System.Drawing.Size(102, 26)
    Me.Btn_Rechercher.TabIndex = 13
    Me.Btn_Rechercher.Values.Image = CType(resources.GetObject("Btn_Rechercher.Values.Image"), System.Drawing.Image)
    Me.Btn_Rechercher.Values.Text = "Rechercher"
    '
    'Btn_Fermer
    '
    Me.Btn_Fermer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Btn_Fermer.Location = New System.Drawing.Point(682, 108)
    Me.Btn_Fermer.Name = "Btn_Fermer"
    Me.Btn_Fermer.Size = New System.Drawing.Size(102, 26)
    Me.Btn_Fermer.TabIndex = 11
    Me.Btn_Fermer.Values.Image = CType(resources.GetObject("Btn_Fermer.Values.Image"), System.Drawing.Image)
    Me.Btn_Fermer.Values.Text = "Fermer"
    '
    'hgrCotisations
    '
    Me.hgrCotisations.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.hgrCotisations.HeaderVisibleSecondary = False
    Me.hgrCotisations.Location = New System.Drawing.Point(0, 216)
    Me.hgrCotisations.Name = "hgrCotisations"
    '
    'hgrCotisations.Panel
    '
    Me.hgrCotisations.Panel.Controls.Add(Me.dGridCotisations)
    Me.hgrCotisations.Size = New System.Drawing.Size(799, 294)
    Me.hgrCotisations.TabIndex = 0
    Me.hgrCotisations.ValuesPrimary.Description = "Nb : {0}"
    Me.hgrCotisations.ValuesPrimary.Heading = "Liste des cotisations"
    Me.hgrCotisations.ValuesPrimary.Image = CType(resources.GetObject("hgrCotisations.ValuesPrimary.Image"), System.Drawing.Image)
    '
    'dGridCotisations
    '
    Me.dGridCotisations.AllowUserToAddRows = False
    Me.dGridCotisations.AllowUserToDeleteRows = False
    Me.dGridCotisations.AllowUserToResizeRows = False
    DataGridViewCellStyle31.BackColor = System.Drawing.Color.White
    DataGridViewCellStyle31.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(198, Byte), Integer))
    DataGridViewCellStyle31.SelectionForeColor = System.Drawing.Color.White
    Me.dGridCotisations.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle31
    Me.dGridCotisations.AutoGenerateColumns = False
    Me.dGridCotisations.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.FactureAnnule, Me.colEspeceRegroupement, Me.Col_NombreBovins, Me.Col_NbBovinsCalcule, Me.DifferenceBovins, Me.Col_NbBovinsDtJour, Me.col_AvecAbonnementNotifElectronique, Me.col_TauxNotifElectronique, Me.col_AvecRemiseNotifElectronique, Me.LibelleTypeFacture, Me.TotalTtc, Me.NumTiers, Me.NomDataGridViewTextBoxColumn, Me.CommuneDataGridViewTextBoxColumn, Me.col_DerniereDtDebutBovins, Me.DerniereDtFinBovins})
    Me.dGridCotisations.DataSource = Me.dBindCotisations
    Me.dGridCotisations.DisableContextMenu = False
    Me.dGridCotisations.DisableTopLeftMenu = False
    Me.dGridCotisations.Dock = System.Windows.Forms.DockStyle.Fill
    Me.dGridCotisations.HideOuterBorders = True
    Me.dGridCotisations.Location = New System.Drawing.Point(0, 0)
    Me.dGridCotisations.Name = "dGridCotisations"
    Me.dGridCotisations.ReadOnly = True
    Me.dGridCotisations.RowHeadersWidth = 20
    Me.dGridCotisations.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
    Me.dGridCotisations.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
    Me.dGridCotisations.Size = New System.Drawing.Size(797, 267)
    Me.dGridCotisations.TabIndex = 0
    '
    'KryptonGroup1
    '
    Me.KryptonGroup1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.KryptonGroup1.Location = New System.Drawing.Point(0, 6)
    Me.KryptonGroup1.Name = "KryptonGroup1"
    '
    'KryptonGroup1.Panel
    '
    Me.KryptonGroup1.Panel.Controls.Add(Me.ckShowNonBovin)
    Me.KryptonGroup1.Panel.Controls.Add(Me.rd_AbonneElecSansMvtElec)
    Me.KryptonGroup1.Panel.Controls.Add(Me.rd_TxNotifElecNotEnough)
    Me.KryptonGroup1.Panel.Controls.Add(Me.txtModeSelection)
    Me.KryptonGroup1.Panel.Controls.Add(Me.cmbEspece)
    Me.KryptonGroup1.Panel.Controls.Add(Me.cmbTypeCotisation)
    Me.KryptonGroup1.Panel.Controls.Add(Me.ctlOrganisme)
    Me.KryptonGroup1.Panel.Controls.Add(Me.ctlAnnee)
    Me.KryptonGroup1.Panel.Controls.Add(Me.Btn_Fermer)
    Me.KryptonGroup1.Panel.Controls.Add(Me.Btn_Rechercher)
    Me.KryptonGroup1.Panel.Controls.Add(Me.rd_CotOK)
    Me.KryptonGroup1.Panel.Controls.Add(Me.rd_FactDiffCalc)
    Me.KryptonGroup1.Panel.Controls.Add(Me.KryptonLabel1)
    Me.KryptonGroup1.Panel.Controls.Add(Me.Label1)
    Me.KryptonGroup1.Panel.Controls.Add(Me.rd_CheptVide)
    Me.KryptonGroup1.Size = New System.Drawing.Size(799, 204)
    Me.KryptonGroup1.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
    Me.KryptonGroup1.StateCommon.Border.Rounding = 7
    Me.KryptonGroup1.TabIndex = 0
    '
    'ckShowNonBovin
    '
    Me.ckShowNonBovin.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.ckShowNonBovin.Location = New System.Drawing.Point(484, 82)
    Me.ckShowNonBovin.Name = "ckShowNonBovin"
    Me.ckShowNonBovin.Size = New System.Drawing.Size(304, 16)
    Me.ckShowNonBovin.TabIndex = 14
    Me.ckShowNonBovin.Values.Text = "Afficher également les cotisations sans éléments bovins"
    '
    'rd_AbonneElecSansMvtElec
    '
    Me.rd_AbonneElecSansMvtElec.Location = New System.Drawing.Point(9, 126)
    Me.rd_AbonneElecSansMvtElec.Name = "rd_AbonneElecSansMvtElec"
    Me.rd_AbonneElecSansMvtElec.Size = New System.Drawing.Size(462, 16)
    Me.rd_AbonneElecSansMvtElec.TabIndex = 8
    Me.rd_AbonneElecSansMvtElec.Values.Text = "Voir les cotisations avec abonnement électronique sans mouvement électronique noti" & _
    "fié"
    '
    'rd_TxNotifElecNotEnough
    '
    Me.rd_TxNotifElecNotEnough.Location = New System.Drawing.Point(9, 104)
    Me.rd_TxNotifElecNotEnough.Name = "rd_TxNotifElecNotEnough"
    Me.rd_TxNotifElecNotEnough.Size = New System.Drawing.Size(409, 16)
    Me.rd_TxNotifElecNotEnough.TabIndex = 7
    Me.rd_TxNotifElecNotEnough.Values.Text = "Voir les cotisations dont le taux de notification électronique n'est pas suffisant"
    '
    'txtModeSelection
    '
    Me.txtModeSelection.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtModeSelection.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
    Me.txtModeSelection.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtModeSelection.LabelText = "Mode de sélection Nb. Bovins"
    Me.txtModeSelection.Location = New System.Drawing.Point(344, 57)
    Me.txtModeSelection.MaxLength = 32767
    Me.txtModeSelection.Name = "txtModeSelection"
    Me.txtModeSelection.ReadOnly = True
    Me.txtModeSelection.Size = New System.Drawing.Size(440, 19)
    Me.txtModeSelection.TabIndex = 12
    Me.txtModeSelection.TextBackColor = System.Drawing.Color.Empty
    '
    'cmbEspece
    '
    Me.cmbEspece.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
    Me.cmbEspece.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmbEspece.Location = New System.Drawing.Point(268, 33)
    Me.cmbEspece.Name = "cmbEspece"
    Me.cmbEspece.Size = New System.Drawing.Size(163, 18)
    Me.cmbEspece.TabIndex = 3
    Me.cmbEspece.Titre = "Espèce"
    '
    'cmbTypeCotisation
    '
    Me.cmbTypeCotisation.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cmbTypeCotisation.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
    Me.cmbTypeCotisation.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmbTypeCotisation.Location = New System.Drawing.Point(433, 33)
    Me.cmbTypeCotisation.Name = "cmbTypeCotisation"
    Me.cmbTypeCotisation.Size = New System.Drawing.Size(351, 18)
    Me.cmbTypeCotisation.TabIndex = 4
    Me.cmbTypeCotisation.Titre = "Type"
    '
    'ctlOrganisme
    '
    Me.ctlOrganisme.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
    Me.ctlOrganisme.Comptabilite = Nothing
    Me.ctlOrganisme.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.ctlOrganisme.LoadMode = Lordaren.Winforms.Krypton.Controls.CtlOrganismeLoadMode.UtiliserContexteSecurite
    Me.ctlOrganisme.Location = New System.Drawing.Point(9, 33)
    Me.ctlOrganisme.Name = "ctlOrganisme"
    Me.ctlOrganisme.Organisme = Nothing
    Me.ctlOrganisme.Size = New System.Drawing.Size(147, 21)
    Me.ctlOrganisme.TabIndex = 1
    '
    'ctlAnnee
    '
    Me.ctlAnnee.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
    Me.ctlAnnee.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.ctlAnnee.Location = New System.Drawing.Point(162, 33)
    Me.ctlAnnee.Name = "ctlAnnee"
    Me.ctlAnnee.Size = New System.Drawing.Size(96, 18)
    Me.ctlAnnee.TabIndex = 2
    '
    'KryptonLabel1
    '
    Me.KryptonLabel1.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
    Me.KryptonLabel1.Location = New System.Drawing.Point(3, 3)
    Me.KryptonLabel1.Name = "KryptonLabel1"
    Me.KryptonLabel1.Size = New System.Drawing.Size(187, 24)
    Me.KryptonLabel1.TabIndex = 0
    Me.KryptonLabel1.Values.Text = "Paramètres généraux"
    '
    'cdAnnuleCotis
    '
    Me.cdAnnuleCotis.ImageSmall = CType(resources.GetObject("cdAnnuleCotis.ImageSmall"), System.Drawing.Image)
    Me.cdAnnuleCotis.Text = "Annuler cette cotisation"
    '
    'cdOteAnnulationCotis
    '
    Me.cdOteAnnulationCotis.ImageSmall = CType(resources.GetObject("cdOteAnnulationCotis.ImageSmall"), System.Drawing.Image)
    Me.cdOteAnnulationCotis.Text = "Oter l'annulation de cette cotisation"
    '
    'cdRemise
    '
    Me.cdRemise.ImageSmall = CType(resources.GetObject("cdRemise.ImageSmall"), System.Drawing.Image)
    Me.cdRemise.Text = "Octroyer la remise électronique"
    '
    'cdNoRemise
    '
    Me.cdNoRemise.ImageSmall = CType(resources.GetObject("cdNoRemise.ImageSmall"), System.Drawing.Image)
    Me.cdNoRemise.Text = "Retirer la remise électronique"
    '
    'cdRetirerEltsBovins
    '
    Me.cdRetirerEltsBovins.ImageSmall = CType(resources.GetObject("cdRetirerEltsBovins.ImageSmall"), System.Drawing.Image)
    Me.cdRetirerEltsBovins.Text = "Retirer les éléments ""Bovins"" cette cotisation"
    '
    'cdRemettreEltsBovins
    '
    Me.cdRemettreEltsBovins.ImageSmall = CType(resources.GetObject("cdRemettreEltsBovins.ImageSmall"), System.Drawing.Image)
    Me.cdRemettreEltsBovins.Text = "Remettre les éléments ""Bovins"" de cette cotisation"
    '
    'dBindCotisations
    '
    Me.dBindCotisations.DataSource = GetType(Lordaren.Facturation.Objets.CotisationBovineForVerif)
    '
    'FactureAnnule
    '
    Me.FactureAnnule.DataPropertyName = "FactureAnnule"
    Me.FactureAnnule.HeaderText = "Annulé"
    Me.FactureAnnule.Name = "FactureAnnule"
    Me.FactureAnnule.ReadOnly = True
    Me.FactureAnnule.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
    Me.FactureAnnule.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
    Me.FactureAnnule.Width = 60
    '
    'colEspeceRegroupement
    '
    Me.colEspeceRegroupement.DataPropertyName = "EspeceRegroupement"
    DataGridViewCellStyle32.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
    Me.colEspeceRegroupement.DefaultCellStyle = DataGridViewCellStyle32
    Me.colEspeceRegroupement.HeaderText = "Esp. reg."
    Me.colEspeceRegroupement.Name = "colEspeceRegroupement"
    Me.colEspeceRegroupement.ReadOnly = True
    Me.colEspeceRegroupement.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
    Me.colEspeceRegroupement.ToolTipText = "Espèce de regroupement"
    Me.colEspeceRegroupement.Width = 70
    '
    'Col_NombreBovins
    '
    Me.Col_NombreBovins.DataPropertyName = "NombreBovins"
    DataGridViewCellStyle33.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
    Me.Col_NombreBovins.DefaultCellStyle = DataGridViewCellStyle33
    Me.Col_NombreBovins.HeaderText = "Nb. Fact."
    Me.Col_NombreBovins.Name = "Col_NombreBovins"
    Me.Col_NombreBovins.ReadOnly = True
    Me.Col_NombreBovins.Width = 80
    '
    'Col_NbBovinsCalcule
    '
    Me.Col_NbBovinsCalcule.DataPropertyName = "NombreBovinsCalcule"
    DataGridViewCellStyle34.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
    Me.Col_NbBovinsCalcule.DefaultCellStyle = DataGridViewCellStyle34
    Me.Col_NbBovinsCalcule.HeaderText = "Nb. Calc."
    Me.Col_NbBovinsCalcule.Name = "Col_NbBovinsCalcule"
    Me.Col_NbBovinsCalcule.ReadOnly = True
    Me.Col_NbBovinsCalcule.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
    Me.Col_NbBovinsCalcule.Width = 80
    '
    'DifferenceBovins
    '
    Me.DifferenceBovins.DataPropertyName = "DifferenceBovins"
    Me.DifferenceBovins.HeaderText = "Diff."
    Me.DifferenceBovins.Name = "DifferenceBovins"
    Me.DifferenceBovins.ReadOnly = True
    Me.DifferenceBovins.Width = 50
    '
    'Col_NbBovinsDtJour
    '
    Me.Col_NbBovinsDtJour.DataPropertyName = "NombreBovinsDateJour"
    DataGridViewCellStyle35.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
    Me.Col_NbBovinsDtJour.DefaultCellStyle = DataGridViewCellStyle35
    Me.Col_NbBovinsDtJour.HeaderText = "Nb. DtJour"
    Me.Col_NbBovinsDtJour.Name = "Col_NbBovinsDtJour"
    Me.Col_NbBovinsDtJour.ReadOnly = True
    Me.Col_NbBovinsDtJour.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
    Me.Col_NbBovinsDtJour.Width = 80
    '
    'col_AvecAbonnementNotifElectronique
    '
    Me.col_AvecAbonnementNotifElectronique.DataPropertyName = "AvecAbonnementNotifElectronique"
    Me.col_AvecAbonnementNotifElectronique.HeaderText = "Abo. Elec."
    Me.col_AvecAbonnementNotifElectronique.Name = "col_AvecAbonnementNotifElectronique"
    Me.col_AvecAbonnementNotifElectronique.ReadOnly = True
    Me.col_AvecAbonnementNotifElectronique.Width = 70
    '
    'col_TauxNotifElectronique
    '
    Me.col_TauxNotifElectronique.DataPropertyName = "TauxNotifElectronique"
    DataGridViewCellStyle36.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
    DataGridViewCellStyle36.Format = "P2"
    Me.col_TauxNotifElectronique.DefaultCellStyle = DataGridViewCellStyle36
    Me.col_TauxNotifElectronique.HeaderText = "Tx Elec."
    Me.col_TauxNotifElectronique.Name = "col_TauxNotifElectronique"
    Me.col_TauxNotifElectronique.ReadOnly = True
    Me.col_TauxNotifElectronique.Width = 70
    '
    'col_AvecRemiseNotifElectronique
    '
    Me.col_AvecRemiseNotifElectronique.DataPropertyName = "AvecRemiseNotifElectronique"
    Me.col_AvecRemiseNotifElectronique.HeaderText = "Rem. Elec."
    Me.col_AvecRemiseNotifElectronique.Name = "col_AvecRemiseNotifElectronique"
    Me.col_AvecRemiseNotifElectronique.ReadOnly = True
    Me.col_AvecRemiseNotifElectronique.Width = 70
    '
    'LibelleTypeFacture
    '
    Me.LibelleTypeFacture.DataPropertyName = "LibelleTypeFacture"
    Me.LibelleTypeFacture.HeaderText = "Type"
    Me.LibelleTypeFacture.Name = "LibelleTypeFacture"
    Me.LibelleTypeFacture.ReadOnly = True
    '
    'TotalTtc
    '
    Me.TotalTtc.DataPropertyName = "TotalTtc"
    DataGridViewCellStyle37.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
    DataGridViewCellStyle37.Format = "C2"
    Me.TotalTtc.DefaultCellStyle = DataGridViewCellStyle37
    Me.TotalTtc.HeaderText = "TTC"
    Me.TotalTtc.Name = "TotalTtc"
    Me.TotalTtc.ReadOnly = True
    Me.TotalTtc.Width = 70
    '
    'NumTiers
    '
    Me.NumTiers.DataPropertyName = "IdentifiantTiers"
    Me.NumTiers.FillWeight = 80.0!
    Me.NumTiers.HeaderText = "N° Tiers"
    Me.NumTiers.Name = "NumTiers"
    Me.NumTiers.ReadOnly = True
    Me.NumTiers.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
    Me.NumTiers.Width = 80
    '
    'NomDataGridViewTextBoxColumn
    '
    Me.NomDataGridViewTextBoxColumn.DataPropertyName = "FactureDestinataire1"
    Me.NomDataGridViewTextBoxColumn.FillWeight = 200.0!
    Me.NomDataGridViewTextBoxColumn.HeaderText = "Nom"
    Me.NomDataGridViewTextBoxColumn.Name = "NomDataGridViewTextBoxColumn"
    Me.NomDataGridViewTextBoxColumn.ReadOnly = True
    Me.NomDataGridViewTextBoxColumn.Width = 200
    '
    'CommuneDataGridViewTextBoxColumn
    '
    Me.CommuneDataGridViewTextBoxColumn.DataPropertyName = "FactureCommune"
    Me.CommuneDataGridViewTextBoxColumn.FillWeight = 150.0!
    Me.CommuneDataGridViewTextBoxColumn.HeaderText = "Commune"
    Me.CommuneDataGridViewTextBoxColumn.Name = "CommuneDataGridViewTextBoxColumn"
    Me.CommuneDataGridViewTextBoxColumn.ReadOnly = True
    Me.CommuneDataGridViewTextBoxColumn.Width = 150
    '
    'col_DerniereDtDebutBovins
    '
    Me.col_DerniereDtDebutBovins.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
    Me.col_DerniereDtDebutBovins.DataPropertyName = "DerniereDtDebutBovins"
    DataGridViewCellStyle38.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
    Me.col_DerniereDtDebutBovins.DefaultCellStyle = DataGridViewCellStyle38
    Me.col_DerniereDtDebutBovins.HeaderText = "Dern. Dt Début Bovins"
    Me.col_DerniereDtDebutBovins.Name = "col_DerniereDtDebutBovins"
    Me.col_DerniereDtDebutBovins.ReadOnly = True
    Me.col_DerniereDtDebutBovins.ToolTipText = "Dernière date de début d'activité bovine"
    Me.col_DerniereDtDebutBovins.Width = 143
    '
    'DerniereDtFinBovins
    '
    Me.DerniereDtFinBovins.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
    Me.DerniereDtFinBovins.DataPropertyName = "DerniereDtFinBovins"
    DataGridViewCellStyle39.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
    Me.DerniereDtFinBovins.DefaultCellStyle = DataGridViewCellStyle39
    Me.DerniereDtFinBovins.HeaderText = "Dern. Dt Fin Bovins"
    Me.DerniereDtFinBovins.Name = "DerniereDtFinBovins"
    Me.DerniereDtFinBovins.ReadOnly = True
    Me.DerniereDtFinBovins.ToolTipText = "Dernière date de fin d'activité bovine"
    Me.DerniereDtFinBovins.Width = 128
    '
    'VerifCotisationEffBovin
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(799, 535)
    Me.Controls.Add(Me.KryptonGroup1)
    Me.Controls.Add(Me.hgrCotisations)
    Me.Cursor = System.Windows.Forms.Cursors.Default
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.MinimumSize = New System.Drawing.Size(815, 574)
    Me.Name = "VerifCotisationEffBovin"
    Me.ShowStatusStrip = True
    Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "Facturation - Cotisation - Vérification des cotisations extraites sur effectif b" & _
    "ovin"
    Me.Controls.SetChildIndex(Me.hgrCotisations, 0)
    Me.Controls.SetChildIndex(Me.KryptonGroup1, 0)
    CType(Me.hgrCotisations.Panel, System.ComponentModel.ISupportInitialize).EndInit()
    Me.hgrCotisations.Panel.ResumeLayout(False)
    CType(Me.hgrCotisations, System.ComponentModel.ISupportInitialize).EndInit()
    Me.hgrCotisations.ResumeLayout(False)
    CType(Me.dGridCotisations, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).EndInit()
    Me.KryptonGroup1.Panel.ResumeLayout(False)
    Me.KryptonGroup1.Panel.PerformLayout()
    CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).EndInit()
    Me.KryptonGroup1.ResumeLayout(False)
    CType(Me.txtModeSelection, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.cmbEspece, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.cmbTypeCotisation, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.ctlOrganisme, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.ctlAnnee, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.dBindCotisations, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub

  Private WithEvents Btn_Fermer As ComponentFactory.Krypton.Toolkit.KryptonButton
  Private WithEvents dBindCotisations As System.Windows.Forms.BindingSource
  Private WithEvents NbBovinsDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
  Private WithEvents DtEditLivreBovinDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
  Private WithEvents Btn_Rechercher As ComponentFactory.Krypton.Toolkit.KryptonButton
  Private WithEvents rd_FactDiffCalc As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
  Private WithEvents rd_CheptVide As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
  Private WithEvents rd_CotOK As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
  Private WithEvents Label1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
  Private WithEvents hgrCotisations As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
  Private WithEvents dGridCotisations As GallaTor.Winforms.Krypton.Controls.DataGridView
  Private WithEvents KryptonGroup1 As ComponentFactory.Krypton.Toolkit.KryptonGroup
  Private WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
  Private WithEvents ctlOrganisme As Lordaren.Winforms.Krypton.Controls.OrganismeSelector
  Private WithEvents ctlAnnee As GallaTor.Winforms.Krypton.Controls.AnneeSelector
  Private WithEvents cmbEspece As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
  Private WithEvents cmbTypeCotisation As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
  Private WithEvents txtModeSelection As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
  Private WithEvents rd_TxNotifElecNotEnough As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
  Private WithEvents cdAnnuleCotis As ComponentFactory.Krypton.Toolkit.KryptonCommand
  Private WithEvents cdOteAnnulationCotis As ComponentFactory.Krypton.Toolkit.KryptonCommand
  Private WithEvents cdRemise As ComponentFactory.Krypton.Toolkit.KryptonCommand
  Private WithEvents cdNoRemise As ComponentFactory.Krypton.Toolkit.KryptonCommand
  Private WithEvents rd_AbonneElecSansMvtElec As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
  Private WithEvents cdRetirerEltsBovins As ComponentFactory.Krypton.Toolkit.KryptonCommand
  Private WithEvents cdRemettreEltsBovins As ComponentFactory.Krypton.Toolkit.KryptonCommand
  Private WithEvents ckShowNonBovin As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
  Friend WithEvents FactureAnnule As System.Windows.Forms.DataGridViewCheckBoxColumn
  Friend WithEvents colEspeceRegroupement As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents Col_NombreBovins As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents Col_NbBovinsCalcule As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents DifferenceBovins As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents Col_NbBovinsDtJour As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents col_AvecAbonnementNotifElectronique As System.Windows.Forms.DataGridViewCheckBoxColumn
  Friend WithEvents col_TauxNotifElectronique As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents col_AvecRemiseNotifElectronique As System.Windows.Forms.DataGridViewCheckBoxColumn
  Friend WithEvents LibelleTypeFacture As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents TotalTtc As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents NumTiers As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents NomDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents CommuneDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents col_DerniereDtDebutBovins As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents DerniereDtFinBovins As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
End Namespace
