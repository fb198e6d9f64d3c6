Namespace Facturation.Winforms.Krypton.Forms.CompteTiers

    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class DetailImpayeTiers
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

        'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form.
        'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
        'Ne la modifiez pas à l'aide de l'éditeur de code.
        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container()
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DetailImpayeTiers))
            Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
            Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
            Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
            Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
            Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
            Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
            Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
            Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
            Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
            Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
            Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
            Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
            Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
            Me.btnFermer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
            Me.KryptonGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
            Me.btnPrintListeFactImpaye = New ComponentFactory.Krypton.Toolkit.KryptonButton()
            Me.btnViewDetail = New ComponentFactory.Krypton.Toolkit.KryptonButton()
            Me.dGrid_Factures = New GallaTor.Winforms.Krypton.Controls.DataGridView()
            Me.Col_LibOrganismeNomCourt = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.Col_TypeFacture = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.Col_NumOrdre = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.Col_Annee = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.Col_LibTypePrestation = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.Col_LibStatutCourt = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.Col_TotalTTC = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.Col_TotalPaye = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.Col_ResteAPayer = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.Col_Annule = New System.Windows.Forms.DataGridViewCheckBoxColumn()
            Me.Col_NumTitre = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.Col_DtTitre = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.col_LibelleAnneeMoisCL = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.dBindFactures = New System.Windows.Forms.BindingSource(Me.components)
            Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
            Me.KryptonGroup2 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
            Me.panEspeces = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
            Me.ckCaprins = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
            Me.dBindSuivi = New System.Windows.Forms.BindingSource(Me.components)
            Me.ckVolaille = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
            Me.ckPorcins = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
            Me.ckOvins = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
            Me.ckBovins = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
            Me.panTransfertDetteATM = New System.Windows.Forms.Panel()
            Me.lblMontantImpaye = New System.Windows.Forms.Label()
            Me.lblTitreImpaye = New System.Windows.Forms.Label()
            Me.txtDtDernPaiement = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
            Me.lblCheptelFlague = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
            Me.txtSecteurCL = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
            Me.grpCoordTiers = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
            Me.lblCodeBellemex = New ComponentFactory.Krypton.Toolkit.KryptonLinkLabel()
            Me.dBindTiers = New System.Windows.Forms.BindingSource(Me.components)
            Me.lblNumTiers = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
            Me.lblCoordCheptelSelect = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
            CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.KryptonGroup1.Panel.SuspendLayout()
            Me.KryptonGroup1.SuspendLayout()
            CType(Me.dGrid_Factures, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.dBindFactures, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.KryptonGroup2.Panel.SuspendLayout()
            Me.KryptonGroup2.SuspendLayout()
            CType(Me.panEspeces, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.panEspeces.SuspendLayout()
            CType(Me.dBindSuivi, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.panTransfertDetteATM.SuspendLayout()
            CType(Me.txtDtDernPaiement, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.txtSecteurCL, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.grpCoordTiers, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.grpCoordTiers.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.grpCoordTiers.Panel.SuspendLayout()
            Me.grpCoordTiers.SuspendLayout()
            CType(Me.dBindTiers, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'btnFermer
            '
            Me.btnFermer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.btnFermer.Location = New System.Drawing.Point(657, 201)
            Me.btnFermer.Name = "btnFermer"
            Me.btnFermer.Size = New System.Drawing.Size(70, 25)
            Me.btnFermer.TabIndex = 4
            Me.btnFermer.Values.Image = CType(resources.GetObject("btnFermer.Values.Image"), System.Drawing.Image)
            Me.btnFermer.Values.Text = "Fermer"
            '
            'KryptonGroup1
            '
            Me.KryptonGroup1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.KryptonGroup1.Location = New System.Drawing.Point(10, 176)
            Me.KryptonGroup1.Name = "KryptonGroup1"
            '
            'KryptonGroup1.Panel
            '
            Me.KryptonGroup1.Panel.Controls.Add(Me.btnPrintListeFactImpaye)
            Me.KryptonGroup1.Panel.Controls.Add(Me.btnViewDetail)
            Me.KryptonGroup1.Panel.Controls.Add(Me.dGrid_Factures)
            Me.KryptonGroup1.Panel.Controls.Add(Me.KryptonLabel1)
            Me.KryptonGroup1.Panel.Controls.Add(Me.btnFermer)
            Me.KryptonGroup1.Size = New System.Drawing.Size(741, 238)
            Me.KryptonGroup1.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
            Me.KryptonGroup1.StateCommon.Border.Rounding = 7
            Me.KryptonGroup1.TabIndex = 1
            '
            'btnPrintListeFactImpaye
            '
            Me.btnPrintListeFactImpaye.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.btnPrintListeFactImpaye.Location = New System.Drawing.Point(8, 201)
            Me.btnPrintListeFactImpaye.Name = "btnPrintListeFactImpaye"
            Me.btnPrintListeFactImpaye.Size = New System.Drawing.Size(187, 25)
            Me.btnPrintListeFactImpaye.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
            Me.btnPrintListeFactImpaye.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
            Me.btnPrintListeFactImpaye.TabIndex = 5
            Me.btnPrintListeFactImpaye.Values.Image = CType(resources.GetObject("btnPrintListeFactImpaye.Values.Image"), System.Drawing.Image)
            Me.btnPrintListeFactImpaye.Values.Text = "Impression - Etat des impayés"
            '
            'btnViewDetail
            '
            Me.btnViewDetail.Anchor = System.Windows.Forms.AnchorStyles.Bottom
            Me.btnViewDetail.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.btnViewDetail.Location = New System.Drawing.Point(360, 201)
            Me.btnViewDetail.Name = "btnViewDetail"
            Me.btnViewDetail.Size = New System.Drawing.Size(117, 25)
            Me.btnViewDetail.TabIndex = 3
            Me.btnViewDetail.Values.Image = CType(resources.GetObject("btnViewDetail.Values.Image"), System.Drawing.Image)
            Me.btnViewDetail.Values.Text = "Détail facture"
            '
            'dGrid_Factures
            '
            Me.dGrid_Factures.AllowUserToAddRows = False
            Me.dGrid_Factures.AllowUserToDeleteRows = False
            Me.dGrid_Factures.AllowUserToResizeRows = False
            DataGridViewCellStyle1.BackColor = System.Drawing.Color.White
            DataGridViewCellStyle1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(198, Byte), Integer))
            DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.White
            Me.dGrid_Factures.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
            Me.dGrid_Factures.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.dGrid_Factures.AutoGenerateColumns = False
            Me.dGrid_Factures.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_LibOrganismeNomCourt, Me.Col_TypeFacture, Me.Col_NumOrdre, Me.Col_Annee, Me.Col_LibTypePrestation, Me.Col_LibStatutCourt, Me.Col_TotalTTC, Me.Col_TotalPaye, Me.Col_ResteAPayer, Me.Col_Annule, Me.Col_NumTitre, Me.Col_DtTitre, Me.col_LibelleAnneeMoisCL})
            Me.dGrid_Factures.DataSource = Me.dBindFactures
            Me.dGrid_Factures.DisableContextMenu = False
            Me.dGrid_Factures.DisableTopLeftMenu = False
            Me.dGrid_Factures.Location = New System.Drawing.Point(8, 33)
            Me.dGrid_Factures.MultiSelect = False
            Me.dGrid_Factures.Name = "dGrid_Factures"
            Me.dGrid_Factures.ReadOnly = True
            Me.dGrid_Factures.RowHeadersWidth = 15
            Me.dGrid_Factures.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
            Me.dGrid_Factures.Size = New System.Drawing.Size(719, 162)
            Me.dGrid_Factures.TabIndex = 2
            '
            'Col_LibOrganismeNomCourt
            '
            Me.Col_LibOrganismeNomCourt.DataPropertyName = "LibelleOrganismeNomCourt"
            DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
            Me.Col_LibOrganismeNomCourt.DefaultCellStyle = DataGridViewCellStyle7
            Me.Col_LibOrganismeNomCourt.FillWeight = 50.0!
            Me.Col_LibOrganismeNomCourt.Frozen = True
            Me.Col_LibOrganismeNomCourt.HeaderText = "Orga."
            Me.Col_LibOrganismeNomCourt.Name = "Col_LibOrganismeNomCourt"
            Me.Col_LibOrganismeNomCourt.ReadOnly = True
            Me.Col_LibOrganismeNomCourt.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
            Me.Col_LibOrganismeNomCourt.Width = 70
            '
            'Col_TypeFacture
            '
            Me.Col_TypeFacture.DataPropertyName = "TypeFacture"
            DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
            Me.Col_TypeFacture.DefaultCellStyle = DataGridViewCellStyle2
            Me.Col_TypeFacture.FillWeight = 25.0!
            Me.Col_TypeFacture.Frozen = True
            Me.Col_TypeFacture.HeaderText = "Ty."
            Me.Col_TypeFacture.Name = "Col_TypeFacture"
            Me.Col_TypeFacture.ReadOnly = True
            Me.Col_TypeFacture.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
            Me.Col_TypeFacture.ToolTipText = "Type de facture"
            Me.Col_TypeFacture.Width = 25
            '
            'Col_NumOrdre
            '
            Me.Col_NumOrdre.DataPropertyName = "LibelleNumeroOrdre"
            DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
            Me.Col_NumOrdre.DefaultCellStyle = DataGridViewCellStyle3
            Me.Col_NumOrdre.FillWeight = 40.0!
            Me.Col_NumOrdre.Frozen = True
            Me.Col_NumOrdre.HeaderText = "N° "
            Me.Col_NumOrdre.Name = "Col_NumOrdre"
            Me.Col_NumOrdre.ReadOnly = True
            Me.Col_NumOrdre.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
            Me.Col_NumOrdre.ToolTipText = "N° de la pièce"
            Me.Col_NumOrdre.Width = 40
            '
            'Col_Annee
            '
            Me.Col_Annee.DataPropertyName = "LibelleAnnee"
            DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
            Me.Col_Annee.DefaultCellStyle = DataGridViewCellStyle4
            Me.Col_Annee.FillWeight = 50.0!
            Me.Col_Annee.Frozen = True
            Me.Col_Annee.HeaderText = "Annee"
            Me.Col_Annee.Name = "Col_Annee"
            Me.Col_Annee.ReadOnly = True
            Me.Col_Annee.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
            Me.Col_Annee.Width = 50
            '
            'Col_LibTypePrestation
            '
            Me.Col_LibTypePrestation.DataPropertyName = "LibelleTypePrestation"
            DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
            Me.Col_LibTypePrestation.DefaultCellStyle = DataGridViewCellStyle5
            Me.Col_LibTypePrestation.FillWeight = 150.0!
            Me.Col_LibTypePrestation.Frozen = True
            Me.Col_LibTypePrestation.HeaderText = "Type Prestation"
            Me.Col_LibTypePrestation.Name = "Col_LibTypePrestation"
            Me.Col_LibTypePrestation.ReadOnly = True
            Me.Col_LibTypePrestation.Width = 150
            '
            'Col_LibStatutCourt
            '
            Me.Col_LibStatutCourt.DataPropertyName = "LibelleStatutCourt"
            DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
            Me.Col_LibStatutCourt.DefaultCellStyle = DataGridViewCellStyle6
            Me.Col_LibStatutCourt.HeaderText = "Statut"
            Me.Col_LibStatutCourt.Name = "Col_LibStatutCourt"
            Me.Col_LibStatutCourt.ReadOnly = True
            '
            'Col_TotalTTC
            '
            Me.Col_TotalTTC.DataPropertyName = "MontantTotal"
            DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
            DataGridViewCellStyle8.Format = "C2"
            Me.Col_TotalTTC.DefaultCellStyle = DataGridViewCellStyle8
            Me.Col_TotalTTC.FillWeight = 60.0!
            Me.Col_TotalTTC.HeaderText = "Tot. Fact."
            Me.Col_TotalTTC.Name = "Col_TotalTTC"
            Me.Col_TotalTTC.ReadOnly = True
            Me.Col_TotalTTC.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
            Me.Col_TotalTTC.Width = 60
            '
            'Col_TotalPaye
            '
            Me.Col_TotalPaye.DataPropertyName = "TotalPaye"
            DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
            DataGridViewCellStyle9.Format = "C2"
            Me.Col_TotalPaye.DefaultCellStyle = DataGridViewCellStyle9
            Me.Col_TotalPaye.FillWeight = 60.0!
            Me.Col_TotalPaye.HeaderText = "Tot. Paye"
            Me.Col_TotalPaye.Name = "Col_TotalPaye"
            Me.Col_TotalPaye.ReadOnly = True
            Me.Col_TotalPaye.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
            Me.Col_TotalPaye.Width = 60
            '
            'Col_ResteAPayer
            '
            Me.Col_ResteAPayer.DataPropertyName = "RestePayer"
            DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
            DataGridViewCellStyle10.Format = "C2"
            Me.Col_ResteAPayer.DefaultCellStyle = DataGridViewCellStyle10
            Me.Col_ResteAPayer.FillWeight = 60.0!
            Me.Col_ResteAPayer.HeaderText = "Reste"
            Me.Col_ResteAPayer.Name = "Col_ResteAPayer"
            Me.Col_ResteAPayer.ReadOnly = True
            Me.Col_ResteAPayer.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
            Me.Col_ResteAPayer.Width = 60
            '
            'Col_Annule
            '
            Me.Col_Annule.DataPropertyName = "Annule"
            Me.Col_Annule.FillWeight = 30.0!
            Me.Col_Annule.HeaderText = "An."
            Me.Col_Annule.Name = "Col_Annule"
            Me.Col_Annule.ReadOnly = True
            Me.Col_Annule.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
            Me.Col_Annule.ToolTipText = "Facture annulée"
            Me.Col_Annule.Width = 30
            '
            'Col_NumTitre
            '
            Me.Col_NumTitre.DataPropertyName = "LibelleNumeroTitre"
            DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
            Me.Col_NumTitre.DefaultCellStyle = DataGridViewCellStyle11
            Me.Col_NumTitre.FillWeight = 50.0!
            Me.Col_NumTitre.HeaderText = "N° Titre"
            Me.Col_NumTitre.Name = "Col_NumTitre"
            Me.Col_NumTitre.ReadOnly = True
            Me.Col_NumTitre.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
            Me.Col_NumTitre.Width = 50
            '
            'Col_DtTitre
            '
            Me.Col_DtTitre.DataPropertyName = "LibelleDateTitre"
            DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
            Me.Col_DtTitre.DefaultCellStyle = DataGridViewCellStyle12
            Me.Col_DtTitre.FillWeight = 80.0!
            Me.Col_DtTitre.HeaderText = "Date titre"
            Me.Col_DtTitre.Name = "Col_DtTitre"
            Me.Col_DtTitre.ReadOnly = True
            Me.Col_DtTitre.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
            Me.Col_DtTitre.Width = 80
            '
            'col_LibelleAnneeMoisCL
            '
            Me.col_LibelleAnneeMoisCL.DataPropertyName = "LibelleAnneeMoisCL"
            DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
            Me.col_LibelleAnneeMoisCL.DefaultCellStyle = DataGridViewCellStyle13
            Me.col_LibelleAnneeMoisCL.FillWeight = 150.0!
            Me.col_LibelleAnneeMoisCL.HeaderText = "Période"
            Me.col_LibelleAnneeMoisCL.Name = "col_LibelleAnneeMoisCL"
            Me.col_LibelleAnneeMoisCL.ReadOnly = True
            Me.col_LibelleAnneeMoisCL.Width = 150
            '
            'dBindFactures
            '
            Me.dBindFactures.DataSource = GetType(Lordaren.Facturation.Objets.Facture)
            '
            'KryptonLabel1
            '
            Me.KryptonLabel1.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
            Me.KryptonLabel1.Location = New System.Drawing.Point(3, 3)
            Me.KryptonLabel1.Name = "KryptonLabel1"
            Me.KryptonLabel1.Size = New System.Drawing.Size(227, 24)
            Me.KryptonLabel1.TabIndex = 0
            Me.KryptonLabel1.Values.Text = "Liste des factures impayés"
            '
            'KryptonGroup2
            '
            Me.KryptonGroup2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.KryptonGroup2.Location = New System.Drawing.Point(10, 6)
            Me.KryptonGroup2.Name = "KryptonGroup2"
            '
            'KryptonGroup2.Panel
            '
            Me.KryptonGroup2.Panel.Controls.Add(Me.panEspeces)
            Me.KryptonGroup2.Panel.Controls.Add(Me.panTransfertDetteATM)
            Me.KryptonGroup2.Panel.Controls.Add(Me.txtDtDernPaiement)
            Me.KryptonGroup2.Panel.Controls.Add(Me.lblCheptelFlague)
            Me.KryptonGroup2.Panel.Controls.Add(Me.txtSecteurCL)
            Me.KryptonGroup2.Panel.Controls.Add(Me.grpCoordTiers)
            Me.KryptonGroup2.Size = New System.Drawing.Size(741, 164)
            Me.KryptonGroup2.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
            Me.KryptonGroup2.StateCommon.Border.Rounding = 7
            Me.KryptonGroup2.TabIndex = 0
            '
            'panEspeces
            '
            Me.panEspeces.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.panEspeces.Controls.Add(Me.ckCaprins)
            Me.panEspeces.Controls.Add(Me.ckVolaille)
            Me.panEspeces.Controls.Add(Me.ckPorcins)
            Me.panEspeces.Controls.Add(Me.ckOvins)
            Me.panEspeces.Controls.Add(Me.ckBovins)
            Me.panEspeces.Location = New System.Drawing.Point(466, 4)
            Me.panEspeces.Name = "panEspeces"
            Me.panEspeces.PanelBackStyle = CType(19, ComponentFactory.Krypton.Toolkit.PaletteBackStyle)
            Me.panEspeces.Size = New System.Drawing.Size(230, 25)
            Me.panEspeces.TabIndex = 17
            '
            'ckCaprins
            '
            Me.ckCaprins.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.ckCaprins.AutoCheck = False
            Me.ckCaprins.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.dBindSuivi, "EstActifCaprins", True))
            Me.ckCaprins.Location = New System.Drawing.Point(100, 3)
            Me.ckCaprins.Name = "ckCaprins"
            Me.ckCaprins.Size = New System.Drawing.Size(35, 18)
            Me.ckCaprins.TabIndex = 3
            Me.ckCaprins.Values.Image = CType(resources.GetObject("ckCaprins.Values.Image"), System.Drawing.Image)
            Me.ckCaprins.Values.Text = ""
            '
            'dBindSuivi
            '
            Me.dBindSuivi.DataSource = GetType(Lordaren.Facturation.Objets.SuiviImpaye)
            '
            'ckVolaille
            '
            Me.ckVolaille.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.ckVolaille.AutoCheck = False
            Me.ckVolaille.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.dBindSuivi, "EstActifVolailleLapin", True))
            Me.ckVolaille.Location = New System.Drawing.Point(192, 3)
            Me.ckVolaille.Name = "ckVolaille"
            Me.ckVolaille.Size = New System.Drawing.Size(35, 18)
            Me.ckVolaille.TabIndex = 5
            Me.ckVolaille.Values.Image = CType(resources.GetObject("ckVolaille.Values.Image"), System.Drawing.Image)
            Me.ckVolaille.Values.Text = ""
            '
            'ckPorcins
            '
            Me.ckPorcins.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.ckPorcins.AutoCheck = False
            Me.ckPorcins.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.dBindSuivi, "EstActifPorcins", True))
            Me.ckPorcins.Location = New System.Drawing.Point(141, 3)
            Me.ckPorcins.Name = "ckPorcins"
            Me.ckPorcins.Size = New System.Drawing.Size(35, 18)
            Me.ckPorcins.TabIndex = 4
            Me.ckPorcins.Values.Image = CType(resources.GetObject("ckPorcins.Values.Image"), System.Drawing.Image)
            Me.ckPorcins.Values.Text = ""
            '
            'ckOvins
            '
            Me.ckOvins.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.ckOvins.AutoCheck = False
            Me.ckOvins.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.dBindSuivi, "EstActifOvins", True))
            Me.ckOvins.Location = New System.Drawing.Point(54, 3)
            Me.ckOvins.Name = "ckOvins"
            Me.ckOvins.Size = New System.Drawing.Size(35, 18)
            Me.ckOvins.TabIndex = 2
            Me.ckOvins.Values.Image = CType(resources.GetObject("ckOvins.Values.Image"), System.Drawing.Image)
            Me.ckOvins.Values.Text = ""
            '
            'ckBovins
            '
            Me.ckBovins.AutoCheck = False
            Me.ckBovins.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.dBindSuivi, "EstActifBovins", True))
            Me.ckBovins.Location = New System.Drawing.Point(8, 3)
            Me.ckBovins.Name = "ckBovins"
            Me.ckBovins.Size = New System.Drawing.Size(35, 18)
            Me.ckBovins.TabIndex = 1
            Me.ckBovins.Values.Image = CType(resources.GetObject("ckBovins.Values.Image"), System.Drawing.Image)
            Me.ckBovins.Values.Text = ""
            '
            'panTransfertDetteATM
            '
            Me.panTransfertDetteATM.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.panTransfertDetteATM.BackColor = System.Drawing.Color.PeachPuff
            Me.panTransfertDetteATM.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Me.panTransfertDetteATM.Controls.Add(Me.lblMontantImpaye)
            Me.panTransfertDetteATM.Controls.Add(Me.lblTitreImpaye)
            Me.panTransfertDetteATM.Location = New System.Drawing.Point(435, 97)
            Me.panTransfertDetteATM.Name = "panTransfertDetteATM"
            Me.panTransfertDetteATM.Size = New System.Drawing.Size(297, 50)
            Me.panTransfertDetteATM.TabIndex = 16
            '
            'lblMontantImpaye
            '
            Me.lblMontantImpaye.BackColor = System.Drawing.Color.Transparent
            Me.lblMontantImpaye.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.lblMontantImpaye.ForeColor = System.Drawing.Color.Red
            Me.lblMontantImpaye.Location = New System.Drawing.Point(-1, 19)
            Me.lblMontantImpaye.Name = "lblMontantImpaye"
            Me.lblMontantImpaye.Size = New System.Drawing.Size(297, 19)
            Me.lblMontantImpaye.TabIndex = 16
            Me.lblMontantImpaye.Text = "666,57 € TTC"
            Me.lblMontantImpaye.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            '
            'lblTitreImpaye
            '
            Me.lblTitreImpaye.BackColor = System.Drawing.Color.Transparent
            Me.lblTitreImpaye.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.lblTitreImpaye.ForeColor = System.Drawing.Color.Red
            Me.lblTitreImpaye.Location = New System.Drawing.Point(-1, 0)
            Me.lblTitreImpaye.Name = "lblTitreImpaye"
            Me.lblTitreImpaye.Size = New System.Drawing.Size(293, 19)
            Me.lblTitreImpaye.TabIndex = 15
            Me.lblTitreImpaye.Text = "Montant total impayé"
            Me.lblTitreImpaye.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            '
            'txtDtDernPaiement
            '
            Me.txtDtDernPaiement.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.txtDtDernPaiement.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.BackColor
            Me.txtDtDernPaiement.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.txtDtDernPaiement.LabelText = "Date du dernier constat de paiement"
            Me.txtDtDernPaiement.Location = New System.Drawing.Point(436, 33)
            Me.txtDtDernPaiement.MaxLength = 32767
            Me.txtDtDernPaiement.Name = "txtDtDernPaiement"
            Me.txtDtDernPaiement.ReadOnly = True
            Me.txtDtDernPaiement.Size = New System.Drawing.Size(291, 19)
            Me.txtDtDernPaiement.TabIndex = 1
            Me.txtDtDernPaiement.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
            Me.txtDtDernPaiement.TextBackColor = System.Drawing.Color.Empty
            '
            'lblCheptelFlague
            '
            Me.lblCheptelFlague.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.lblCheptelFlague.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
            Me.lblCheptelFlague.Location = New System.Drawing.Point(493, 61)
            Me.lblCheptelFlague.Name = "lblCheptelFlague"
            Me.lblCheptelFlague.Size = New System.Drawing.Size(193, 24)
            Me.lblCheptelFlague.StateCommon.ShortText.Color1 = System.Drawing.Color.DarkRed
            Me.lblCheptelFlague.StateCommon.ShortText.Color2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
            Me.lblCheptelFlague.StateCommon.ShortText.ColorStyle = CType(18, ComponentFactory.Krypton.Toolkit.PaletteColorStyle)
            Me.lblCheptelFlague.TabIndex = 3
            Me.lblCheptelFlague.Values.Image = CType(resources.GetObject("lblCheptelFlague.Values.Image"), System.Drawing.Image)
            Me.lblCheptelFlague.Values.Text = "Cheptel flagué I.P.G"
            '
            'txtSecteurCL
            '
            Me.txtSecteurCL.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.txtSecteurCL.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.BackColor
            Me.txtSecteurCL.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.txtSecteurCL.LabelText = "Secteur C.L"
            Me.txtSecteurCL.Location = New System.Drawing.Point(436, 4)
            Me.txtSecteurCL.MaxLength = 32767
            Me.txtSecteurCL.Name = "txtSecteurCL"
            Me.txtSecteurCL.ReadOnly = True
            Me.txtSecteurCL.Size = New System.Drawing.Size(291, 19)
            Me.txtSecteurCL.TabIndex = 1
            Me.txtSecteurCL.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
            Me.txtSecteurCL.TextBackColor = System.Drawing.Color.Empty
            '
            'grpCoordTiers
            '
            Me.grpCoordTiers.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.grpCoordTiers.GroupBackStyle = CType(22, ComponentFactory.Krypton.Toolkit.PaletteBackStyle)
            Me.grpCoordTiers.GroupBorderStyle = CType(22, ComponentFactory.Krypton.Toolkit.PaletteBorderStyle)
            Me.grpCoordTiers.Location = New System.Drawing.Point(8, 3)
            Me.grpCoordTiers.Name = "grpCoordTiers"
            '
            'grpCoordTiers.Panel
            '
            Me.grpCoordTiers.Panel.Controls.Add(Me.lblCodeBellemex)
            Me.grpCoordTiers.Panel.Controls.Add(Me.lblNumTiers)
            Me.grpCoordTiers.Panel.Controls.Add(Me.lblCoordCheptelSelect)
            Me.grpCoordTiers.Size = New System.Drawing.Size(422, 145)
            Me.grpCoordTiers.TabIndex = 0
            '
            'lblCodeBellemex
            '
            Me.lblCodeBellemex.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindTiers, "CodeBellemex", True))
            Me.lblCodeBellemex.Dock = System.Windows.Forms.DockStyle.Right
            Me.lblCodeBellemex.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitlePanel
            Me.lblCodeBellemex.Location = New System.Drawing.Point(305, 0)
            Me.lblCodeBellemex.Name = "lblCodeBellemex"
            Me.lblCodeBellemex.Size = New System.Drawing.Size(115, 29)
            Me.lblCodeBellemex.TabIndex = 1
            Me.lblCodeBellemex.Values.Text = "E000456784"
            '
            'dBindTiers
            '
            Me.dBindTiers.DataSource = GetType(Lordaren.InterServices.Objets.Tiers)
            '
            'lblNumTiers
            '
            Me.lblNumTiers.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindTiers, "FormattedNumeroTiers", True))
            Me.lblNumTiers.Dock = System.Windows.Forms.DockStyle.Left
            Me.lblNumTiers.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitlePanel
            Me.lblNumTiers.Location = New System.Drawing.Point(0, 0)
            Me.lblNumTiers.Name = "lblNumTiers"
            Me.lblNumTiers.Size = New System.Drawing.Size(122, 29)
            Me.lblNumTiers.TabIndex = 0
            Me.lblNumTiers.Values.Text = "FR 67000000"
            '
            'lblCoordCheptelSelect
            '
            Me.lblCoordCheptelSelect.AutoSize = False
            Me.lblCoordCheptelSelect.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindTiers, "AdresseCompleteAvecPaysTelFaxFormatted", True))
            Me.lblCoordCheptelSelect.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.lblCoordCheptelSelect.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.lblCoordCheptelSelect.ForeColor = System.Drawing.Color.FromArgb(CType(CType(76, Byte), Integer), CType(CType(76, Byte), Integer), CType(CType(76, Byte), Integer))
            Me.lblCoordCheptelSelect.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.SuperTip
            Me.lblCoordCheptelSelect.Location = New System.Drawing.Point(0, 29)
            Me.lblCoordCheptelSelect.Name = "lblCoordCheptelSelect"
            Me.lblCoordCheptelSelect.Size = New System.Drawing.Size(420, 114)
            Me.lblCoordCheptelSelect.StateCommon.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.lblCoordCheptelSelect.Text = "TEST"
            Me.lblCoordCheptelSelect.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            '
            'DetailImpayeTiers
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.ClientSize = New System.Drawing.Size(757, 439)
            Me.Controls.Add(Me.KryptonGroup2)
            Me.Controls.Add(Me.KryptonGroup1)
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
            Me.MinimumSize = New System.Drawing.Size(763, 467)
            Me.Name = "DetailImpayeTiers"
            Me.ShowStatusStrip = True
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            Me.Text = "--- TITRE ---"
            Me.Controls.SetChildIndex(Me.KryptonGroup1, 0)
            Me.Controls.SetChildIndex(Me.KryptonGroup2, 0)
            CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).EndInit()
            Me.KryptonGroup1.Panel.ResumeLayout(False)
            Me.KryptonGroup1.Panel.PerformLayout()
            CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).EndInit()
            Me.KryptonGroup1.ResumeLayout(False)
            CType(Me.dGrid_Factures, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.dBindFactures, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).EndInit()
            Me.KryptonGroup2.Panel.ResumeLayout(False)
            Me.KryptonGroup2.Panel.PerformLayout()
            CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).EndInit()
            Me.KryptonGroup2.ResumeLayout(False)
            CType(Me.panEspeces, System.ComponentModel.ISupportInitialize).EndInit()
            Me.panEspeces.ResumeLayout(False)
            Me.panEspeces.PerformLayout()
            CType(Me.dBindSuivi, System.ComponentModel.ISupportInitialize).EndInit()
            Me.panTransfertDetteATM.ResumeLayout(False)
            CType(Me.txtDtDernPaiement, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.txtSecteurCL, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.grpCoordTiers.Panel, System.ComponentModel.ISupportInitialize).EndInit()
            Me.grpCoordTiers.Panel.ResumeLayout(False)
            Me.grpCoordTiers.Panel.PerformLayout()
            CType(Me.grpCoordTiers, System.ComponentModel.ISupportInitialize).EndInit()
            Me.grpCoordTiers.ResumeLayout(False)
            CType(Me.dBindTiers, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)
            Me.PerformLayout()

        End Sub

        Private WithEvents btnFermer As ComponentFactory.Krypton.Toolkit.KryptonButton
        Private WithEvents KryptonGroup1 As ComponentFactory.Krypton.Toolkit.KryptonGroup
        Private WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Private WithEvents KryptonGroup2 As ComponentFactory.Krypton.Toolkit.KryptonGroup
        Private WithEvents dBindFactures As System.Windows.Forms.BindingSource
        Private WithEvents dGrid_Factures As GallaTor.Winforms.Krypton.Controls.DataGridView
        Private WithEvents Col_LibOrganismeNomCourt As System.Windows.Forms.DataGridViewTextBoxColumn
        Private WithEvents Col_TypeFacture As System.Windows.Forms.DataGridViewTextBoxColumn
        Private WithEvents Col_NumOrdre As System.Windows.Forms.DataGridViewTextBoxColumn
        Private WithEvents Col_Annee As System.Windows.Forms.DataGridViewTextBoxColumn
        Private WithEvents Col_LibTypePrestation As System.Windows.Forms.DataGridViewTextBoxColumn
        Private WithEvents Col_LibStatutCourt As System.Windows.Forms.DataGridViewTextBoxColumn
        Private WithEvents Col_TotalTTC As System.Windows.Forms.DataGridViewTextBoxColumn
        Private WithEvents Col_TotalPaye As System.Windows.Forms.DataGridViewTextBoxColumn
        Private WithEvents Col_ResteAPayer As System.Windows.Forms.DataGridViewTextBoxColumn
        Private WithEvents Col_Annule As System.Windows.Forms.DataGridViewCheckBoxColumn
        Private WithEvents Col_NumTitre As System.Windows.Forms.DataGridViewTextBoxColumn
        Private WithEvents Col_DtTitre As System.Windows.Forms.DataGridViewTextBoxColumn
        Private WithEvents col_LibelleAnneeMoisCL As System.Windows.Forms.DataGridViewTextBoxColumn
        Private WithEvents lblCheptelFlague As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Private WithEvents grpCoordTiers As ComponentFactory.Krypton.Toolkit.KryptonGroup
        Private WithEvents lblCodeBellemex As ComponentFactory.Krypton.Toolkit.KryptonLinkLabel
        Private WithEvents lblNumTiers As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Private WithEvents lblCoordCheptelSelect As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
        Private WithEvents btnViewDetail As ComponentFactory.Krypton.Toolkit.KryptonButton
        Private WithEvents dBindTiers As System.Windows.Forms.BindingSource
        Private WithEvents txtDtDernPaiement As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
        Private WithEvents txtSecteurCL As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
        Private WithEvents panTransfertDetteATM As System.Windows.Forms.Panel
        Private WithEvents lblMontantImpaye As System.Windows.Forms.Label
        Private WithEvents lblTitreImpaye As System.Windows.Forms.Label
        Private WithEvents btnPrintListeFactImpaye As ComponentFactory.Krypton.Toolkit.KryptonButton
        Private WithEvents panEspeces As ComponentFactory.Krypton.Toolkit.KryptonPanel
        Private WithEvents ckCaprins As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
        Private WithEvents ckVolaille As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
        Private WithEvents ckPorcins As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
        Private WithEvents ckOvins As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
        Private WithEvents ckBovins As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
        Private WithEvents dBindSuivi As System.Windows.Forms.BindingSource
    End Class
End Namespace
