Namespace Forms.Commandes
Partial Public NotInheritable Class MajCommande
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MajCommande))
        spl_Main = New ComponentFactory.Krypton.Toolkit.KryptonSplitContainer()
        hgr_Annulation = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        txtMotifAnnulation = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        dBindCommande = New BindingSource(components)
        txtUserAnnulation = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        txtDtAnnulation = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
        Ck_Annule = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Btn_Fermer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Btn_ValiderNew = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Btn_Valider = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        hgr_CommandeFabricant = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        lblDateBonFabricant = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
        cmbFabricant = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
        Btn_ImprimerCdeFabricant = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        hgr_TypeCommande = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        lbl_InfoRemise = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        lblDateRecu = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
        txtDetailPaiement = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Btn_ImprimerRecu = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        cmbTypePaiement = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
        cmbTypeFacture = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
        hgr_Tiers = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        ctlDetenteur = New Lordaren.Winforms.Krypton.Controls.TiersDetenteurSelector()
        Lbl_CoordCheptelSelect = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        SelectTiers = New Lordaren.Winforms.Krypton.Controls.TiersSelector()
        hgr_Commentaire = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Txt_Commentaire = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        hgr_ParamGeneraux = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        txtNumRemiseExceptionnelle = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
        btnVoirFacture = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        LblDateRealisationPrestation = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
        lblDateValeur = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
        txtNumLotCommande = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        txtNumCommande = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        txtSecteurCL = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        ctlPeriode = New Lordaren.Facturation.Winforms.Krypton.Controls.PeriodeSelector()
        ctlOrganisme = New Lordaren.Winforms.Krypton.Controls.OrganismeSelector()
        ctlAnnee = New GallaTor.Winforms.Krypton.Controls.AnneeSelector()
        hgr_Articles = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        btn_Reinitialiser = New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup()
        pan_Total = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        lblDtLettreAnomalie = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
        Btn_PrintAnomalieCheque = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Lbl_AvertNonModifiable = New Label()
        Tbl_Total = New TableLayoutPanel()
        Label5 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Label6 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Label2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Label3 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Label4 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Label1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Lbl_PasDeBC = New Label()
        CType(spl_Main, ComponentModel.ISupportInitialize).BeginInit()
        CType(spl_Main.Panel1, ComponentModel.ISupportInitialize).BeginInit()
        spl_Main.Panel1.SuspendLayout()
        CType(spl_Main.Panel2, ComponentModel.ISupportInitialize).BeginInit()
        spl_Main.Panel2.SuspendLayout()
        spl_Main.SuspendLayout()
        CType(hgr_Annulation, ComponentModel.ISupportInitialize).BeginInit()
        CType(hgr_Annulation.Panel, ComponentModel.ISupportInitialize).BeginInit()
        hgr_Annulation.Panel.SuspendLayout()
        hgr_Annulation.SuspendLayout()
        CType(txtMotifAnnulation, ComponentModel.ISupportInitialize).BeginInit()
        CType(dBindCommande, ComponentModel.ISupportInitialize).BeginInit()
        CType(txtUserAnnulation, ComponentModel.ISupportInitialize).BeginInit()
        CType(txtDtAnnulation, ComponentModel.ISupportInitialize).BeginInit()
        CType(hgr_CommandeFabricant, ComponentModel.ISupportInitialize).BeginInit()
        CType(hgr_CommandeFabricant.Panel, ComponentModel.ISupportInitialize).BeginInit()
        hgr_CommandeFabricant.Panel.SuspendLayout()
        hgr_CommandeFabricant.SuspendLayout()
        CType(lblDateBonFabricant, ComponentModel.ISupportInitialize).BeginInit()
        CType(cmbFabricant, ComponentModel.ISupportInitialize).BeginInit()
        CType(hgr_TypeCommande, ComponentModel.ISupportInitialize).BeginInit()
        CType(hgr_TypeCommande.Panel, ComponentModel.ISupportInitialize).BeginInit()
        hgr_TypeCommande.Panel.SuspendLayout()
        hgr_TypeCommande.SuspendLayout()
        CType(lblDateRecu, ComponentModel.ISupportInitialize).BeginInit()
        CType(txtDetailPaiement, ComponentModel.ISupportInitialize).BeginInit()
        CType(cmbTypePaiement, ComponentModel.ISupportInitialize).BeginInit()
        CType(cmbTypeFacture, ComponentModel.ISupportInitialize).BeginInit()
        CType(hgr_Tiers, ComponentModel.ISupportInitialize).BeginInit()
        CType(hgr_Tiers.Panel, ComponentModel.ISupportInitialize).BeginInit()
        hgr_Tiers.Panel.SuspendLayout()
        hgr_Tiers.SuspendLayout()
        CType(ctlDetenteur, ComponentModel.ISupportInitialize).BeginInit()
        CType(SelectTiers, ComponentModel.ISupportInitialize).BeginInit()
        CType(hgr_Commentaire, ComponentModel.ISupportInitialize).BeginInit()
        CType(hgr_Commentaire.Panel, ComponentModel.ISupportInitialize).BeginInit()
        hgr_Commentaire.Panel.SuspendLayout()
        hgr_Commentaire.SuspendLayout()
        CType(hgr_ParamGeneraux, ComponentModel.ISupportInitialize).BeginInit()
        CType(hgr_ParamGeneraux.Panel, ComponentModel.ISupportInitialize).BeginInit()
        hgr_ParamGeneraux.Panel.SuspendLayout()
        hgr_ParamGeneraux.SuspendLayout()
        CType(txtNumRemiseExceptionnelle, ComponentModel.ISupportInitialize).BeginInit()
        CType(LblDateRealisationPrestation, ComponentModel.ISupportInitialize).BeginInit()
        CType(lblDateValeur, ComponentModel.ISupportInitialize).BeginInit()
        CType(txtNumLotCommande, ComponentModel.ISupportInitialize).BeginInit()
        CType(txtNumCommande, ComponentModel.ISupportInitialize).BeginInit()
        CType(txtSecteurCL, ComponentModel.ISupportInitialize).BeginInit()
        CType(ctlPeriode, ComponentModel.ISupportInitialize).BeginInit()
        CType(ctlOrganisme, ComponentModel.ISupportInitialize).BeginInit()
        CType(ctlAnnee, ComponentModel.ISupportInitialize).BeginInit()
        CType(hgr_Articles, ComponentModel.ISupportInitialize).BeginInit()
        CType(hgr_Articles.Panel, ComponentModel.ISupportInitialize).BeginInit()
        hgr_Articles.SuspendLayout()
        CType(pan_Total, ComponentModel.ISupportInitialize).BeginInit()
        pan_Total.SuspendLayout()
        CType(lblDtLettreAnomalie, ComponentModel.ISupportInitialize).BeginInit()
        Tbl_Total.SuspendLayout()
        SuspendLayout()
        ' 
        ' spl_Main
        ' 
        spl_Main.Cursor = Cursors.Default
        spl_Main.Dock = DockStyle.Fill
        spl_Main.FixedPanel = FixedPanel.Panel1
        spl_Main.IsSplitterFixed = True
        spl_Main.Location = New Point(0, 0)
        spl_Main.Name = "spl_Main"
        ' 
        ' spl_Main.Panel1
        ' 
        spl_Main.Panel1.Controls.Add(hgr_Annulation)
        spl_Main.Panel1.Controls.Add(Btn_Fermer)
        spl_Main.Panel1.Controls.Add(Btn_ValiderNew)
        spl_Main.Panel1.Controls.Add(Btn_Valider)
        spl_Main.Panel1.Controls.Add(hgr_CommandeFabricant)
        spl_Main.Panel1.Controls.Add(hgr_TypeCommande)
        spl_Main.Panel1.Controls.Add(hgr_Tiers)
        spl_Main.Panel1.Controls.Add(hgr_Commentaire)
        spl_Main.Panel1.Controls.Add(hgr_ParamGeneraux)
        ' 
        ' spl_Main.Panel2
        ' 
        spl_Main.Panel2.Controls.Add(hgr_Articles)
        spl_Main.Panel2.Controls.Add(pan_Total)
        spl_Main.Panel2.Controls.Add(Lbl_PasDeBC)
        spl_Main.Size = New Size(914, 697)
        spl_Main.SplitterDistance = 380
        spl_Main.TabIndex = 2
        ' 
        ' hgr_Annulation
        ' 
        hgr_Annulation.Dock = DockStyle.Top
        hgr_Annulation.HeaderVisibleSecondary = False
        hgr_Annulation.Location = New Point(0, 572)
        hgr_Annulation.Name = "hgr_Annulation"
        ' 
        ' hgr_Annulation.Panel
        ' 
        hgr_Annulation.Panel.Controls.Add(txtMotifAnnulation)
        hgr_Annulation.Panel.Controls.Add(txtUserAnnulation)
        hgr_Annulation.Panel.Controls.Add(txtDtAnnulation)
        hgr_Annulation.Panel.Controls.Add(Ck_Annule)
        hgr_Annulation.Size = New Size(380, 84)
        hgr_Annulation.TabIndex = 5
        hgr_Annulation.ValuesPrimary.Heading = "Annulation"
        hgr_Annulation.ValuesPrimary.Image = CType(resources.GetObject("hgr_Annulation.ValuesPrimary.Image"), Image)
        ' 
        ' txtMotifAnnulation
        ' 
        txtMotifAnnulation.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.ContentBorder
        txtMotifAnnulation.DataBindings.Add(New Binding("Text", dBindCommande, "FactureMotifAnnulation", True))
        txtMotifAnnulation.Font = New Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        txtMotifAnnulation.LabelText = "Motif"
        txtMotifAnnulation.Location = New Point(4, 30)
        txtMotifAnnulation.MaxLength = 32767
        txtMotifAnnulation.Name = "txtMotifAnnulation"
        txtMotifAnnulation.Size = New Size(369, 19)
        txtMotifAnnulation.TabIndex = 3
        txtMotifAnnulation.TextBackColor = Nothing
        ' 
        ' dBindCommande
        ' 
        dBindCommande.DataSource = GetType(Objets.Commande)
        ' 
        ' txtUserAnnulation
        ' 
        txtUserAnnulation.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.ContentBorder
        txtUserAnnulation.DataBindings.Add(New Binding("Text", dBindCommande, "FactureUserAnnulation", True))
        txtUserAnnulation.Font = New Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        txtUserAnnulation.LabelText = "par"
        txtUserAnnulation.Location = New Point(211, 3)
        txtUserAnnulation.MaxLength = 32767
        txtUserAnnulation.Name = "txtUserAnnulation"
        txtUserAnnulation.Size = New Size(162, 19)
        txtUserAnnulation.TabIndex = 2
        txtUserAnnulation.TextBackColor = Nothing
        txtUserAnnulation.TextEnabled = False
        ' 
        ' txtDtAnnulation
        ' 
        txtDtAnnulation.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.ContentBorder
        txtDtAnnulation.DataBindings.Add(New Binding("ValueNullable", dBindCommande, "FactureDateAnnulation", True))
        txtDtAnnulation.DateEnabled = False
        txtDtAnnulation.Font = New Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        txtDtAnnulation.LabelText = "Cotisation annulée"
        txtDtAnnulation.Location = New Point(120, 3)
        txtDtAnnulation.MaxDate = New Date(9998, 12, 31, 0, 0, 0, 0)
        txtDtAnnulation.MinDate = New Date(1753, 1, 1, 0, 0, 0, 0)
        txtDtAnnulation.Name = "txtDtAnnulation"
        txtDtAnnulation.ShowLabel = False
        txtDtAnnulation.Size = New Size(82, 18)
        txtDtAnnulation.TabIndex = 1
        ' 
        ' Ck_Annule
        ' 
        Ck_Annule.DataBindings.Add(New Binding("Checked", dBindCommande, "FactureAnnule", True))
        Ck_Annule.Location = New Point(4, 3)
        Ck_Annule.Name = "Ck_Annule"
        Ck_Annule.Size = New Size(118, 16)
        Ck_Annule.TabIndex = 0
        Ck_Annule.Values.Text = "Prestation annulée"
        ' 
        ' Btn_Fermer
        ' 
        Btn_Fermer.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        Btn_Fermer.Location = New Point(304, 662)
        Btn_Fermer.Name = "Btn_Fermer"
        Btn_Fermer.Size = New Size(70, 26)
        Btn_Fermer.TabIndex = 8
        Btn_Fermer.Values.Image = CType(resources.GetObject("Btn_Fermer.Values.Image"), Image)
        Btn_Fermer.Values.Text = "Fermer"
        ' 
        ' Btn_ValiderNew
        ' 
        Btn_ValiderNew.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        Btn_ValiderNew.Location = New Point(72, 662)
        Btn_ValiderNew.Name = "Btn_ValiderNew"
        Btn_ValiderNew.Size = New Size(131, 26)
        Btn_ValiderNew.TabIndex = 7
        Btn_ValiderNew.Values.Image = CType(resources.GetObject("Btn_ValiderNew.Values.Image"), Image)
        Btn_ValiderNew.Values.Text = "Valider et nouveau"
        ' 
        ' Btn_Valider
        ' 
        Btn_Valider.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        Btn_Valider.Location = New Point(2, 662)
        Btn_Valider.Name = "Btn_Valider"
        Btn_Valider.Size = New Size(64, 26)
        Btn_Valider.TabIndex = 6
        Btn_Valider.Values.Image = CType(resources.GetObject("Btn_Valider.Values.Image"), Image)
        Btn_Valider.Values.Text = "Valider"
        ' 
        ' hgr_CommandeFabricant
        ' 
        hgr_CommandeFabricant.Dock = DockStyle.Top
        hgr_CommandeFabricant.HeaderVisibleSecondary = False
        hgr_CommandeFabricant.Location = New Point(0, 477)
        hgr_CommandeFabricant.Name = "hgr_CommandeFabricant"
        ' 
        ' hgr_CommandeFabricant.Panel
        ' 
        hgr_CommandeFabricant.Panel.Controls.Add(lblDateBonFabricant)
        hgr_CommandeFabricant.Panel.Controls.Add(cmbFabricant)
        hgr_CommandeFabricant.Panel.Controls.Add(Btn_ImprimerCdeFabricant)
        hgr_CommandeFabricant.Size = New Size(380, 95)
        hgr_CommandeFabricant.TabIndex = 4
        hgr_CommandeFabricant.ValuesPrimary.Heading = "Bon de commande au fabricant"
        hgr_CommandeFabricant.ValuesPrimary.Image = CType(resources.GetObject("hgr_CommandeFabricant.ValuesPrimary.Image"), Image)
        ' 
        ' lblDateBonFabricant
        ' 
        lblDateBonFabricant.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.ContentBorder
        lblDateBonFabricant.DataBindings.Add(New Binding("Value", dBindCommande, "DateEditionBonFabricant", True))
        lblDateBonFabricant.DateEnabled = False
        lblDateBonFabricant.Font = New Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblDateBonFabricant.LabelText = "Dt. envoi"
        lblDateBonFabricant.Location = New Point(5, 6)
        lblDateBonFabricant.MaxDate = New Date(9998, 12, 31, 0, 0, 0, 0)
        lblDateBonFabricant.MinDate = New Date(1753, 1, 1, 0, 0, 0, 0)
        lblDateBonFabricant.Name = "lblDateBonFabricant"
        lblDateBonFabricant.Size = New Size(138, 18)
        lblDateBonFabricant.TabIndex = 0
        ' 
        ' cmbFabricant
        ' 
        cmbFabricant.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.ContentBorder
        cmbFabricant.DataBindings.Add(New Binding("SelectedValue", dBindCommande, "CodeFabricant", True, DataSourceUpdateMode.OnPropertyChanged))
        cmbFabricant.Font = New Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        cmbFabricant.ListeEnabled = False
        cmbFabricant.Location = New Point(149, 6)
        cmbFabricant.Name = "cmbFabricant"
        cmbFabricant.Size = New Size(224, 18)
        cmbFabricant.TabIndex = 1
        cmbFabricant.Titre = "Fabricant"
        ' 
        ' Btn_ImprimerCdeFabricant
        ' 
        Btn_ImprimerCdeFabricant.Location = New Point(62, 30)
        Btn_ImprimerCdeFabricant.Name = "Btn_ImprimerCdeFabricant"
        Btn_ImprimerCdeFabricant.Size = New Size(255, 28)
        Btn_ImprimerCdeFabricant.TabIndex = 2
        Btn_ImprimerCdeFabricant.Values.Image = CType(resources.GetObject("Btn_ImprimerCdeFabricant.Values.Image"), Image)
        Btn_ImprimerCdeFabricant.Values.Text = "Réimprimer le bon de commande fabricant"
        ' 
        ' hgr_TypeCommande
        ' 
        hgr_TypeCommande.Dock = DockStyle.Top
        hgr_TypeCommande.HeaderVisibleSecondary = False
        hgr_TypeCommande.Location = New Point(0, 359)
        hgr_TypeCommande.Name = "hgr_TypeCommande"
        ' 
        ' hgr_TypeCommande.Panel
        ' 
        hgr_TypeCommande.Panel.Controls.Add(lbl_InfoRemise)
        hgr_TypeCommande.Panel.Controls.Add(lblDateRecu)
        hgr_TypeCommande.Panel.Controls.Add(txtDetailPaiement)
        hgr_TypeCommande.Panel.Controls.Add(Btn_ImprimerRecu)
        hgr_TypeCommande.Panel.Controls.Add(cmbTypePaiement)
        hgr_TypeCommande.Panel.Controls.Add(cmbTypeFacture)
        hgr_TypeCommande.Size = New Size(380, 118)
        hgr_TypeCommande.TabIndex = 3
        hgr_TypeCommande.ValuesPrimary.Heading = "Mode de facturation"
        hgr_TypeCommande.ValuesPrimary.Image = CType(resources.GetObject("hgr_TypeCommande.ValuesPrimary.Image"), Image)
        ' 
        ' lbl_InfoRemise
        ' 
        lbl_InfoRemise.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalPanel
        lbl_InfoRemise.Location = New Point(5, 41)
        lbl_InfoRemise.Name = "lbl_InfoRemise"
        lbl_InfoRemise.Size = New Size(119, 24)
        lbl_InfoRemise.TabIndex = 3
        lbl_InfoRemise.Values.Text = "TexteRemise"
        ' 
        ' lblDateRecu
        ' 
        lblDateRecu.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.ContentBorder
        lblDateRecu.DataBindings.Add(New Binding("Value", dBindCommande, "DateEditionRecu", True, DataSourceUpdateMode.OnPropertyChanged))
        lblDateRecu.DateEnabled = False
        lblDateRecu.Font = New Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblDateRecu.LabelText = "Date d'édition du reçu"
        lblDateRecu.Location = New Point(5, 61)
        lblDateRecu.MaxDate = New Date(9998, 12, 31, 0, 0, 0, 0)
        lblDateRecu.MinDate = New Date(1753, 1, 1, 0, 0, 0, 0)
        lblDateRecu.Name = "lblDateRecu"
        lblDateRecu.Size = New Size(200, 18)
        lblDateRecu.TabIndex = 4
        ' 
        ' txtDetailPaiement
        ' 
        txtDetailPaiement.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.ContentBorder
        txtDetailPaiement.DataBindings.Add(New Binding("Text", dBindCommande, "DetailPaiement", True))
        txtDetailPaiement.Font = New Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        txtDetailPaiement.LabelText = "Détail paiement"
        txtDetailPaiement.Location = New Point(5, 31)
        txtDetailPaiement.MaxLength = 32767
        txtDetailPaiement.Name = "txtDetailPaiement"
        txtDetailPaiement.Size = New Size(368, 19)
        txtDetailPaiement.TabIndex = 2
        txtDetailPaiement.TextBackColor = Nothing
        ' 
        ' Btn_ImprimerRecu
        ' 
        Btn_ImprimerRecu.Location = New Point(211, 56)
        Btn_ImprimerRecu.Name = "Btn_ImprimerRecu"
        Btn_ImprimerRecu.Size = New Size(120, 28)
        Btn_ImprimerRecu.TabIndex = 5
        Btn_ImprimerRecu.Values.Image = CType(resources.GetObject("Btn_ImprimerRecu.Values.Image"), Image)
        Btn_ImprimerRecu.Values.Text = "Réimprimer reçu"
        ' 
        ' cmbTypePaiement
        ' 
        cmbTypePaiement.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.ContentBorder
        cmbTypePaiement.DataBindings.Add(New Binding("SelectedValue", dBindCommande, "TypePaiement", True, DataSourceUpdateMode.OnPropertyChanged))
        cmbTypePaiement.Font = New Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        cmbTypePaiement.Location = New Point(191, 7)
        cmbTypePaiement.Name = "cmbTypePaiement"
        cmbTypePaiement.Size = New Size(182, 18)
        cmbTypePaiement.TabIndex = 1
        cmbTypePaiement.Titre = "payé par"
        ' 
        ' cmbTypeFacture
        ' 
        cmbTypeFacture.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.ContentBorder
        cmbTypeFacture.DataBindings.Add(New Binding("SelectedValue", dBindCommande, "TypeFacture", True, DataSourceUpdateMode.OnPropertyChanged))
        cmbTypeFacture.Font = New Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        cmbTypeFacture.Location = New Point(5, 7)
        cmbTypeFacture.Name = "cmbTypeFacture"
        cmbTypeFacture.Size = New Size(180, 18)
        cmbTypeFacture.TabIndex = 0
        cmbTypeFacture.Titre = "Mode"
        ' 
        ' hgr_Tiers
        ' 
        hgr_Tiers.Dock = DockStyle.Top
        hgr_Tiers.HeaderVisibleSecondary = False
        hgr_Tiers.Location = New Point(0, 222)
        hgr_Tiers.Name = "hgr_Tiers"
        ' 
        ' hgr_Tiers.Panel
        ' 
        hgr_Tiers.Panel.Controls.Add(ctlDetenteur)
        hgr_Tiers.Panel.Controls.Add(Lbl_CoordCheptelSelect)
        hgr_Tiers.Panel.Controls.Add(SelectTiers)
        hgr_Tiers.Size = New Size(380, 137)
        hgr_Tiers.TabIndex = 2
        hgr_Tiers.ValuesPrimary.Heading = "Tiers concerné"
        hgr_Tiers.ValuesPrimary.Image = CType(resources.GetObject("hgr_Tiers.ValuesPrimary.Image"), Image)
        ' 
        ' ctlDetenteur
        ' 
        ctlDetenteur.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        ctlDetenteur.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.ContentBorder
        ctlDetenteur.BaseTiers = Nothing
        ctlDetenteur.DataBindings.Add(New Binding("SelectedTiers", dBindCommande, "Tiers", True))
        ctlDetenteur.DisplayMode = Lordaren.Winforms.Krypton.Controls.CtlDetenteurDisplayMode.NumeroNom
        ctlDetenteur.Font = New Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        ctlDetenteur.Location = New Point(126, 3)
        ctlDetenteur.Name = "ctlDetenteur"
        ctlDetenteur.SelectedNumeroTiers = Nothing
        ctlDetenteur.SelectedTiers = Nothing
        ctlDetenteur.ShowLabel = False
        ctlDetenteur.Size = New Size(247, 18)
        ctlDetenteur.TabIndex = 1
        ctlDetenteur.Titre = "Det."
        ' 
        ' Lbl_CoordCheptelSelect
        ' 
        Lbl_CoordCheptelSelect.AutoSize = False
        Lbl_CoordCheptelSelect.DataBindings.Add(New Binding("Text", dBindCommande, "AdresseFacturationFormatted", True, DataSourceUpdateMode.OnPropertyChanged))
        Lbl_CoordCheptelSelect.Dock = DockStyle.Bottom
        Lbl_CoordCheptelSelect.Font = New Font("Microsoft Sans Serif", 9.75F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        Lbl_CoordCheptelSelect.ForeColor = Color.FromArgb(CByte(21), CByte(66), CByte(139))
        Lbl_CoordCheptelSelect.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalPanel
        Lbl_CoordCheptelSelect.Location = New Point(0, 24)
        Lbl_CoordCheptelSelect.Name = "Lbl_CoordCheptelSelect"
        Lbl_CoordCheptelSelect.Size = New Size(378, 86)
        Lbl_CoordCheptelSelect.StateCommon.Font = New Font("Microsoft Sans Serif", 9.75F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        Lbl_CoordCheptelSelect.Text = "M. DUPONT" & vbCrLf & "9 RUE DES PRES" & vbCrLf & "VACHEVILLE" & vbCrLf & "67500 ST VACHEVILLE" & vbCrLf & "TEST"
        ' 
        ' SelectTiers
        ' 
        SelectTiers.AllowedTiers = Lordaren.InterServices.Objets.TiersFilterMode.CheptelOrBellemex
        SelectTiers.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.ContentBorder
        SelectTiers.DataBindings.Add(New Binding("NumeroTiers", dBindCommande, "NumeroTiers", True))
        SelectTiers.Font = New Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        SelectTiers.Location = New Point(3, 3)
        SelectTiers.Name = "SelectTiers"
        SelectTiers.NumeroTiers = CType(resources.GetObject("SelectTiers.NumeroTiers"), Lordaren.InterServices.Objets.IdentifiantTiers)
        SelectTiers.Size = New Size(120, 20)
        SelectTiers.TabIndex = 0
        ' 
        ' hgr_Commentaire
        ' 
        hgr_Commentaire.Dock = DockStyle.Top
        hgr_Commentaire.HeaderVisibleSecondary = False
        hgr_Commentaire.Location = New Point(0, 131)
        hgr_Commentaire.Name = "hgr_Commentaire"
        ' 
        ' hgr_Commentaire.Panel
        ' 
        hgr_Commentaire.Panel.Controls.Add(Txt_Commentaire)
        hgr_Commentaire.Size = New Size(380, 91)
        hgr_Commentaire.TabIndex = 1
        hgr_Commentaire.ValuesPrimary.Heading = "Commentaire"
        hgr_Commentaire.ValuesPrimary.Image = CType(resources.GetObject("hgr_Commentaire.ValuesPrimary.Image"), Image)
        ' 
        ' Txt_Commentaire
        ' 
        Txt_Commentaire.DataBindings.Add(New Binding("Text", dBindCommande, "Commentaire", True))
        Txt_Commentaire.Dock = DockStyle.Fill
        Txt_Commentaire.Location = New Point(0, 0)
        Txt_Commentaire.Multiline = True
        Txt_Commentaire.Name = "Txt_Commentaire"
        Txt_Commentaire.ScrollBars = ScrollBars.Vertical
        Txt_Commentaire.Size = New Size(378, 64)
        Txt_Commentaire.TabIndex = 0
        ' 
        ' hgr_ParamGeneraux
        ' 
        hgr_ParamGeneraux.Dock = DockStyle.Top
        hgr_ParamGeneraux.HeaderVisibleSecondary = False
        hgr_ParamGeneraux.Location = New Point(0, 0)
        hgr_ParamGeneraux.Name = "hgr_ParamGeneraux"
        ' 
        ' hgr_ParamGeneraux.Panel
        ' 
        hgr_ParamGeneraux.Panel.Controls.Add(txtNumRemiseExceptionnelle)
        hgr_ParamGeneraux.Panel.Controls.Add(btnVoirFacture)
        hgr_ParamGeneraux.Panel.Controls.Add(LblDateRealisationPrestation)
        hgr_ParamGeneraux.Panel.Controls.Add(lblDateValeur)
        hgr_ParamGeneraux.Panel.Controls.Add(txtNumLotCommande)
        hgr_ParamGeneraux.Panel.Controls.Add(txtNumCommande)
        hgr_ParamGeneraux.Panel.Controls.Add(txtSecteurCL)
        hgr_ParamGeneraux.Panel.Controls.Add(ctlPeriode)
        hgr_ParamGeneraux.Panel.Controls.Add(ctlOrganisme)
        hgr_ParamGeneraux.Panel.Controls.Add(ctlAnnee)
        hgr_ParamGeneraux.Size = New Size(380, 131)
        hgr_ParamGeneraux.TabIndex = 0
        hgr_ParamGeneraux.ValuesPrimary.Description = "ID : {0}"
        hgr_ParamGeneraux.ValuesPrimary.Heading = "Paramètres généraux"
        hgr_ParamGeneraux.ValuesPrimary.Image = CType(resources.GetObject("hgr_ParamGeneraux.ValuesPrimary.Image"), Image)
        ' 
        ' txtNumRemiseExceptionnelle
        ' 
        txtNumRemiseExceptionnelle.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.ContentBorder
        txtNumRemiseExceptionnelle.ContentBackColor = Color.Empty
        txtNumRemiseExceptionnelle.DataBindings.Add(New Binding("Value", dBindCommande, "TauxRemiseForUser", True))
        txtNumRemiseExceptionnelle.ErrorContentBackColor = Color.LightSalmon
        txtNumRemiseExceptionnelle.ErrorTextColor = Color.Red
        txtNumRemiseExceptionnelle.Font = New Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        txtNumRemiseExceptionnelle.LabelText = "Remise except. (en %)"
        txtNumRemiseExceptionnelle.Location = New Point(211, _L_LblPU)
        txtNumRemiseExceptionnelle.Margin = New Padding(0)
        txtNumRemiseExceptionnelle.MaximumValue = New Decimal(New Integer() {100, 0, 0, 0})
        txtNumRemiseExceptionnelle.MinimumValue = New Decimal(New Integer() {0, 0, 0, 0})
        txtNumRemiseExceptionnelle.Name = "txtNumRemiseExceptionnelle"
        txtNumRemiseExceptionnelle.ShowZero = True
        txtNumRemiseExceptionnelle.Size = New Size(164, 20)
        txtNumRemiseExceptionnelle.TabIndex = 9
        txtNumRemiseExceptionnelle.TextColor = Color.Empty
        txtNumRemiseExceptionnelle.Value = New Decimal(New Integer() {0, 0, 0, 0})
        ' 
        ' btnVoirFacture
        ' 
        btnVoirFacture.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnVoirFacture.Location = New Point(5, _L_LblPU)
        btnVoirFacture.Name = "btnVoirFacture"
        btnVoirFacture.Size = New Size(197, 23)
        btnVoirFacture.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        btnVoirFacture.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        btnVoirFacture.TabIndex = 8
        btnVoirFacture.Values.Image = CType(resources.GetObject("btnVoirFacture.Values.Image"), Image)
        btnVoirFacture.Values.Text = "Visualiser la facture rattachée"
        ' 
        ' LblDateRealisationPrestation
        ' 
        LblDateRealisationPrestation.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.ContentBorder
        LblDateRealisationPrestation.DataBindings.Add(New Binding("Value", dBindCommande, "DateRealisationPrestation", True))
        LblDateRealisationPrestation.Font = New Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        LblDateRealisationPrestation.LabelText = "Prestation réalisée le"
        LblDateRealisationPrestation.Location = New Point(2, 52)
        LblDateRealisationPrestation.MaxDate = New Date(9998, 12, 31, 0, 0, 0, 0)
        LblDateRealisationPrestation.MinDate = New Date(1753, 1, 1, 0, 0, 0, 0)
        LblDateRealisationPrestation.Name = "LblDateRealisationPrestation"
        LblDateRealisationPrestation.Size = New Size(200, 18)
        LblDateRealisationPrestation.TabIndex = 6
        ' 
        ' lblDateValeur
        ' 
        lblDateValeur.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.ContentBorder
        lblDateValeur.DataBindings.Add(New Binding("Value", dBindCommande, "DateValeur", True))
        lblDateValeur.Font = New Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblDateValeur.LabelText = "du"
        lblDateValeur.Location = New Point(162, 3)
        lblDateValeur.MaxDate = New Date(9998, 12, 31, 0, 0, 0, 0)
        lblDateValeur.MinDate = New Date(1753, 1, 1, 0, 0, 0, 0)
        lblDateValeur.Name = "lblDateValeur"
        lblDateValeur.Size = New Size(109, 18)
        lblDateValeur.TabIndex = 2
        ' 
        ' txtNumLotCommande
        ' 
        txtNumLotCommande.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.ContentBorder
        txtNumLotCommande.DataBindings.Add(New Binding("Text", dBindCommande, "LibelleNumLotCommandes", True))
        txtNumLotCommande.Font = New Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        txtNumLotCommande.LabelText = "Intégré au lot n°"
        txtNumLotCommande.Location = New Point(205, 51)
        txtNumLotCommande.MaxLength = 32767
        txtNumLotCommande.Name = "txtNumLotCommande"
        txtNumLotCommande.Size = New Size(170, 19)
        txtNumLotCommande.TabIndex = 7
        txtNumLotCommande.TextAlign = HorizontalAlignment.Center
        txtNumLotCommande.TextBackColor = Nothing
        txtNumLotCommande.TextEnabled = False
        ' 
        ' txtNumCommande
        ' 
        txtNumCommande.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.ContentBorder
        txtNumCommande.DataBindings.Add(New Binding("Text", dBindCommande, "LibelleNumeroCommande", True))
        txtNumCommande.Font = New Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        txtNumCommande.LabelText = "N°"
        txtNumCommande.Location = New Point(5, 3)
        txtNumCommande.MaxLength = 32767
        txtNumCommande.Name = "txtNumCommande"
        txtNumCommande.Size = New Size(64, 19)
        txtNumCommande.TabIndex = 0
        txtNumCommande.TextAlign = HorizontalAlignment.Center
        txtNumCommande.TextBackColor = Nothing
        txtNumCommande.TextEnabled = False
        ' 
        ' txtSecteurCL
        ' 
        txtSecteurCL.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.ContentBorder
        txtSecteurCL.DataBindings.Add(New Binding("Text", dBindCommande, "SecteurCL", True))
        txtSecteurCL.Font = New Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        txtSecteurCL.LabelText = "Sect. CL"
        txtSecteurCL.Location = New Point(282, 27)
        txtSecteurCL.MaxLength = 32767
        txtSecteurCL.Name = "txtSecteurCL"
        txtSecteurCL.Size = New Size(93, 19)
        txtSecteurCL.TabIndex = 5
        txtSecteurCL.TextAlign = HorizontalAlignment.Center
        txtSecteurCL.TextBackColor = Nothing
        ' 
        ' ctlPeriode
        ' 
        ctlPeriode.AutoSize = True
        ctlPeriode.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.ContentBorder
        ctlPeriode.Font = New Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        ctlPeriode.Location = New Point(2, 27)
        ctlPeriode.Name = "ctlPeriode"
        ctlPeriode.Periode = Nothing
        ctlPeriode.Size = New Size(268, 18)
        ctlPeriode.TabIndex = 4
        ctlPeriode.TypePeriode = Facturation.Objets.TypePeriodeFacturation.NoPeriode
        ' 
        ' ctlOrganisme
        ' 
        ctlOrganisme.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.ContentBorder
        ctlOrganisme.Comptabilite = Nothing
        ctlOrganisme.DataBindings.Add(New Binding("Organisme", dBindCommande, "Organisme", True, DataSourceUpdateMode.OnPropertyChanged))
        ctlOrganisme.Enabled = False
        ctlOrganisme.Font = New Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        ctlOrganisme.LoadMode = Lordaren.Winforms.Krypton.Controls.CtlOrganismeLoadMode.UtiliserContexteSecurite
        ctlOrganisme.Location = New Point(74, 3)
        ctlOrganisme.Name = "ctlOrganisme"
        ctlOrganisme.Organisme = Nothing
        ctlOrganisme.ShowLabel = False
        ctlOrganisme.Size = New Size(82, 18)
        ctlOrganisme.TabIndex = 1
        ' 
        ' ctlAnnee
        ' 
        ctlAnnee.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.ContentBorder
        ctlAnnee.DataBindings.Add(New Binding("Annee", dBindCommande, "Annee", True))
        ctlAnnee.Font = New Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        ctlAnnee.Location = New Point(277, 3)
        ctlAnnee.Name = "ctlAnnee"
        ctlAnnee.Size = New Size(97, 18)
        ctlAnnee.TabIndex = 3
        ' 
        ' hgr_Articles
        ' 
        hgr_Articles.ButtonSpecs.AddRange(New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup() {btn_Reinitialiser})
        hgr_Articles.Dock = DockStyle.Top
        hgr_Articles.HeaderVisibleSecondary = False
        hgr_Articles.Location = New Point(0, 0)
        hgr_Articles.Name = "hgr_Articles"
        hgr_Articles.Size = New Size(529, 190)
        hgr_Articles.StateCommon.HeaderPrimary.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
        hgr_Articles.TabIndex = 0
        hgr_Articles.ValuesPrimary.Heading = "%TITRE%"
        hgr_Articles.ValuesPrimary.Image = CType(resources.GetObject("hgr_Articles.ValuesPrimary.Image"), Image)
        ' 
        ' btn_Reinitialiser
        ' 
        btn_Reinitialiser.Image = CType(resources.GetObject("btn_Reinitialiser.Image"), Image)
        btn_Reinitialiser.Text = "Réinitialiser"
        btn_Reinitialiser.UniqueName = "F9E4817100044BF9F9E4817100044BF9"
        ' 
        ' pan_Total
        ' 
        pan_Total.Controls.Add(lblDtLettreAnomalie)
        pan_Total.Controls.Add(Btn_PrintAnomalieCheque)
        pan_Total.Controls.Add(Lbl_AvertNonModifiable)
        pan_Total.Controls.Add(Tbl_Total)
        pan_Total.Dock = DockStyle.Bottom
        pan_Total.Location = New Point(0, 612)
        pan_Total.Name = "pan_Total"
        pan_Total.Size = New Size(529, _L_LblTot)
        pan_Total.TabIndex = 2
        ' 
        ' lblDtLettreAnomalie
        ' 
        lblDtLettreAnomalie.DataBindings.Add(New Binding("Value", dBindCommande, "DateEditionLettreAnomalie", True, DataSourceUpdateMode.OnPropertyChanged))
        lblDtLettreAnomalie.DateEnabled = False
        lblDtLettreAnomalie.Font = New Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        lblDtLettreAnomalie.LabelText = "Env. le"
        lblDtLettreAnomalie.Location = New Point(197, 54)
        lblDtLettreAnomalie.MaxDate = New Date(9998, 12, 31, 0, 0, 0, 0)
        lblDtLettreAnomalie.MinDate = New Date(1753, 1, 1, 0, 0, 0, 0)
        lblDtLettreAnomalie.Name = "lblDtLettreAnomalie"
        lblDtLettreAnomalie.Size = New Size(129, 18)
        lblDtLettreAnomalie.TabIndex = 2
        ' 
        ' Btn_PrintAnomalieCheque
        ' 
        Btn_PrintAnomalieCheque.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        Btn_PrintAnomalieCheque.Location = New Point(3, 50)
        Btn_PrintAnomalieCheque.Name = "Btn_PrintAnomalieCheque"
        Btn_PrintAnomalieCheque.Size = New Size(188, 26)
        Btn_PrintAnomalieCheque.TabIndex = 1
        Btn_PrintAnomalieCheque.TabStop = False
        Btn_PrintAnomalieCheque.Values.Image = CType(resources.GetObject("Btn_PrintAnomalieCheque.Values.Image"), Image)
        Btn_PrintAnomalieCheque.Values.Text = "Impr. lettre anomalie chèque"
        ' 
        ' Lbl_AvertNonModifiable
        ' 
        Lbl_AvertNonModifiable.Anchor = AnchorStyles.None
        Lbl_AvertNonModifiable.BackColor = Color.AntiqueWhite
        Lbl_AvertNonModifiable.BorderStyle = BorderStyle.FixedSingle
        Lbl_AvertNonModifiable.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        Lbl_AvertNonModifiable.ForeColor = Color.Red
        Lbl_AvertNonModifiable.Location = New Point(18, 19)
        Lbl_AvertNonModifiable.Margin = New Padding(0)
        Lbl_AvertNonModifiable.Name = "Lbl_AvertNonModifiable"
        Lbl_AvertNonModifiable.Size = New Size(325, 22)
        Lbl_AvertNonModifiable.TabIndex = 0
        Lbl_AvertNonModifiable.Text = "Cette commande a été validée et n'est plus modifiable"
        Lbl_AvertNonModifiable.TextAlign = ContentAlignment.MiddleCenter
        ' 
        ' Tbl_Total
        ' 
        Tbl_Total.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Tbl_Total.BackColor = Color.White
        Tbl_Total.CellBorderStyle = TableLayoutPanelCellBorderStyle.[Single]
        Tbl_Total.ColumnCount = 2
        Tbl_Total.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 60F))
        Tbl_Total.ColumnStyles.Add(New ColumnStyle())
        Tbl_Total.Controls.Add(Label5, 1, 2)
        Tbl_Total.Controls.Add(Label6, 1, 1)
        Tbl_Total.Controls.Add(Label2, 1, 0)
        Tbl_Total.Controls.Add(Label3, 0, 2)
        Tbl_Total.Controls.Add(Label4, 0, 1)
        Tbl_Total.Controls.Add(Label1, 0, 0)
        Tbl_Total.Location = New Point(377, 8)
        Tbl_Total.Margin = New Padding(0)
        Tbl_Total.Name = "Tbl_Total"
        Tbl_Total.RowCount = 3
        Tbl_Total.RowStyles.Add(New RowStyle(SizeType.Absolute, 23F))
        Tbl_Total.RowStyles.Add(New RowStyle(SizeType.Absolute, 23F))
        Tbl_Total.RowStyles.Add(New RowStyle(SizeType.Absolute, 23F))
        Tbl_Total.Size = New Size(152, 73)
        Tbl_Total.TabIndex = 4
        ' 
        ' Label5
        ' 
        Label5.BackColor = Color.Linen
        Label5.DataBindings.Add(New Binding("Text", dBindCommande, "TotalTtc", True, DataSourceUpdateMode.OnPropertyChanged, Nothing, "C2"))
        Label5.Dock = DockStyle.Fill
        Label5.Location = New Point(62, 49)
        Label5.Margin = New Padding(0, 0, 3, 0)
        Label5.Name = "Label5"
        Label5.Size = New Size(86, 23)
        Label5.StateCommon.ShortText.Font = New Font("Microsoft Sans Serif", 9.75F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        Label5.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Label5.StateCommon.ShortText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
        Label5.TabIndex = 5
        ' 
        ' Label6
        ' 
        Label6.BackColor = Color.Linen
        Label6.DataBindings.Add(New Binding("Text", dBindCommande, "TotalTva", True, DataSourceUpdateMode.OnPropertyChanged, Nothing, "C2"))
        Label6.Dock = DockStyle.Fill
        Label6.Location = New Point(62, 25)
        Label6.Margin = New Padding(0, 0, 3, 0)
        Label6.Name = "Label6"
        Label6.Size = New Size(86, 23)
        Label6.StateCommon.ShortText.Font = New Font("Microsoft Sans Serif", 9.75F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        Label6.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Label6.StateCommon.ShortText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
        Label6.TabIndex = 3
        ' 
        ' Label2
        ' 
        Label2.BackColor = Color.Linen
        Label2.DataBindings.Add(New Binding("Text", dBindCommande, "TotalHT", True, DataSourceUpdateMode.OnPropertyChanged, Nothing, "C2"))
        Label2.Dock = DockStyle.Fill
        Label2.Location = New Point(62, 1)
        Label2.Margin = New Padding(0, 0, 3, 0)
        Label2.Name = "Label2"
        Label2.Size = New Size(86, 23)
        Label2.StateCommon.ShortText.Font = New Font("Microsoft Sans Serif", 9.75F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        Label2.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Label2.StateCommon.ShortText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
        Label2.TabIndex = 1
        ' 
        ' Label3
        ' 
        Label3.BackColor = Color.PeachPuff
        Label3.Dock = DockStyle.Fill
        Label3.Location = New Point(1, 49)
        Label3.Margin = New Padding(0)
        Label3.Name = "Label3"
        Label3.Size = New Size(60, 23)
        Label3.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
        Label3.StateCommon.ShortText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
        Label3.TabIndex = 4
        Label3.Values.Text = "Total TTC"
        ' 
        ' Label4
        ' 
        Label4.BackColor = Color.PeachPuff
        Label4.Dock = DockStyle.Fill
        Label4.Location = New Point(1, 25)
        Label4.Margin = New Padding(0)
        Label4.Name = "Label4"
        Label4.Size = New Size(60, 23)
        Label4.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
        Label4.StateCommon.ShortText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
        Label4.TabIndex = 2
        Label4.Values.Text = "Total TVA"
        ' 
        ' Label1
        ' 
        Label1.BackColor = Color.PeachPuff
        Label1.Dock = DockStyle.Fill
        Label1.Location = New Point(1, 1)
        Label1.Margin = New Padding(0)
        Label1.Name = "Label1"
        Label1.Size = New Size(60, 23)
        Label1.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
        Label1.StateCommon.ShortText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
        Label1.TabIndex = 0
        Label1.Values.Text = "Total HT"
        ' 
        ' Lbl_PasDeBC
        ' 
        Lbl_PasDeBC.Anchor = AnchorStyles.None
        Lbl_PasDeBC.BackColor = Color.AntiqueWhite
        Lbl_PasDeBC.BorderStyle = BorderStyle.FixedSingle
        Lbl_PasDeBC.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        Lbl_PasDeBC.ForeColor = Color.Red
        Lbl_PasDeBC.Location = New Point(105, 295)
        Lbl_PasDeBC.Name = "Lbl_PasDeBC"
        Lbl_PasDeBC.Size = New Size(340, 45)
        Lbl_PasDeBC.TabIndex = 1
        Lbl_PasDeBC.Text = "Aucun bon de commande n'a été trouvé pour l'année sélectionnée"
        Lbl_PasDeBC.TextAlign = ContentAlignment.MiddleCenter
        ' 
        ' MajCommande
        ' 
        AutoScaleDimensions = New SizeF(6F, 14F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(914, 719)
        Controls.Add(spl_Main)
        Cursor = Cursors.Default
        Icon = CType(resources.GetObject("$this.Icon"), Icon)
        MinimumSize = New Size(900, 700)
        Name = "MajCommande"
        ShowStatusStrip = True
        StartPosition = FormStartPosition.CenterParent
        Text = "Commande / Prestation - Saisie des bons de commande / prestatation"
        Controls.SetChildIndex(spl_Main, 0)
        CType(spl_Main.Panel1, ComponentModel.ISupportInitialize).EndInit()
        spl_Main.Panel1.ResumeLayout(False)
        CType(spl_Main.Panel2, ComponentModel.ISupportInitialize).EndInit()
        spl_Main.Panel2.ResumeLayout(False)
        CType(spl_Main, ComponentModel.ISupportInitialize).EndInit()
        spl_Main.ResumeLayout(False)
        CType(hgr_Annulation.Panel, ComponentModel.ISupportInitialize).EndInit()
        hgr_Annulation.Panel.ResumeLayout(False)
        hgr_Annulation.Panel.PerformLayout()
        CType(hgr_Annulation, ComponentModel.ISupportInitialize).EndInit()
        hgr_Annulation.ResumeLayout(False)
        CType(txtMotifAnnulation, ComponentModel.ISupportInitialize).EndInit()
        CType(dBindCommande, ComponentModel.ISupportInitialize).EndInit()
        CType(txtUserAnnulation, ComponentModel.ISupportInitialize).EndInit()
        CType(txtDtAnnulation, ComponentModel.ISupportInitialize).EndInit()
        CType(hgr_CommandeFabricant.Panel, ComponentModel.ISupportInitialize).EndInit()
        hgr_CommandeFabricant.Panel.ResumeLayout(False)
        CType(hgr_CommandeFabricant, ComponentModel.ISupportInitialize).EndInit()
        hgr_CommandeFabricant.ResumeLayout(False)
        CType(lblDateBonFabricant, ComponentModel.ISupportInitialize).EndInit()
        CType(cmbFabricant, ComponentModel.ISupportInitialize).EndInit()
        CType(hgr_TypeCommande.Panel, ComponentModel.ISupportInitialize).EndInit()
        hgr_TypeCommande.Panel.ResumeLayout(False)
        hgr_TypeCommande.Panel.PerformLayout()
        CType(hgr_TypeCommande, ComponentModel.ISupportInitialize).EndInit()
        hgr_TypeCommande.ResumeLayout(False)
        CType(lblDateRecu, ComponentModel.ISupportInitialize).EndInit()
        CType(txtDetailPaiement, ComponentModel.ISupportInitialize).EndInit()
        CType(cmbTypePaiement, ComponentModel.ISupportInitialize).EndInit()
        CType(cmbTypeFacture, ComponentModel.ISupportInitialize).EndInit()
        CType(hgr_Tiers.Panel, ComponentModel.ISupportInitialize).EndInit()
        hgr_Tiers.Panel.ResumeLayout(False)
        CType(hgr_Tiers, ComponentModel.ISupportInitialize).EndInit()
        hgr_Tiers.ResumeLayout(False)
        CType(ctlDetenteur, ComponentModel.ISupportInitialize).EndInit()
        CType(SelectTiers, ComponentModel.ISupportInitialize).EndInit()
        CType(hgr_Commentaire.Panel, ComponentModel.ISupportInitialize).EndInit()
        hgr_Commentaire.Panel.ResumeLayout(False)
        hgr_Commentaire.Panel.PerformLayout()
        CType(hgr_Commentaire, ComponentModel.ISupportInitialize).EndInit()
        hgr_Commentaire.ResumeLayout(False)
        CType(hgr_ParamGeneraux.Panel, ComponentModel.ISupportInitialize).EndInit()
        hgr_ParamGeneraux.Panel.ResumeLayout(False)
        hgr_ParamGeneraux.Panel.PerformLayout()
        CType(hgr_ParamGeneraux, ComponentModel.ISupportInitialize).EndInit()
        hgr_ParamGeneraux.ResumeLayout(False)
        CType(txtNumRemiseExceptionnelle, ComponentModel.ISupportInitialize).EndInit()
        CType(LblDateRealisationPrestation, ComponentModel.ISupportInitialize).EndInit()
        CType(lblDateValeur, ComponentModel.ISupportInitialize).EndInit()
        CType(txtNumLotCommande, ComponentModel.ISupportInitialize).EndInit()
        CType(txtNumCommande, ComponentModel.ISupportInitialize).EndInit()
        CType(txtSecteurCL, ComponentModel.ISupportInitialize).EndInit()
        CType(ctlPeriode, ComponentModel.ISupportInitialize).EndInit()
        CType(ctlOrganisme, ComponentModel.ISupportInitialize).EndInit()
        CType(ctlAnnee, ComponentModel.ISupportInitialize).EndInit()
        CType(hgr_Articles.Panel, ComponentModel.ISupportInitialize).EndInit()
        CType(hgr_Articles, ComponentModel.ISupportInitialize).EndInit()
        hgr_Articles.ResumeLayout(False)
        CType(pan_Total, ComponentModel.ISupportInitialize).EndInit()
        pan_Total.ResumeLayout(False)
        CType(lblDtLettreAnomalie, ComponentModel.ISupportInitialize).EndInit()
        Tbl_Total.ResumeLayout(False)
        Tbl_Total.PerformLayout()
        ResumeLayout(False)
        PerformLayout()
    End Sub

End Class
End Namespace
