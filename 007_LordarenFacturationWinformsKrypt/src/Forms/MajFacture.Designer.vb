Namespace Forms
Partial Class MajFacture
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Peut être modifié à l'aide du Concepteur Windows Form.  
    'Ne le modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MajFacture))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle18 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle19 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle20 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle21 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle22 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle23 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle24 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle25 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle26 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle27 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle28 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.dBindArticles = New System.Windows.Forms.BindingSource(Me.components)
        Me.dBindFacture = New System.Windows.Forms.BindingSource(Me.components)
        Me.dBindEditions = New System.Windows.Forms.BindingSource(Me.components)
        Me.dBindPaiements = New System.Windows.Forms.BindingSource(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Txt_Prestation = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.Txt_TypeFacture = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.Txt_Annee = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.Txt_Organisme = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.Txt_Observations = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.Txt_NbArticles = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.Txt_TotalTVA = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.Txt_TotalTTC = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.Txt_OrigineCreation = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.Txt_LotPaiement = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.Txt_Commande = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.DtPick_DtTitre = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
        Me.DtPick_DtAnnulation = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
        Me.DtPick_DtMiseEnFact = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
        Me.DtPick_Creation = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
        Me.DtPick_DtLimitePaiement = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
        Me.Txt_MotifAnnulation = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.Txt_UserAnnulation = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.Txt_NumTitre = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.Txt_ResteAPayerTTC = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.Txt_TotalPayeTTC = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.Txt_TotalHT = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.Txt_NumOrdre = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.Txt_NumDemFacturation = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.Txt_UserCreation = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.Ck_Annule = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.Txt_SectCL = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.Btn_RechargerAdresse = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Lbl_Tiers = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.uTiers_NumTiers = New Lordaren.Winforms.Krypton.Controls.TiersSelector()
        Me.dGrid_Articles = New GallaTor.Winforms.Krypton.Controls.DataGridView()
        Me.Col_NbElement = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_LibArticle = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_PrixUnitHT = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TauxRemise = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MontantUnitTotalHT = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_TotalHT = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_TauxTVA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_TotalTVA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_TotalTTC = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_Observations = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Pan_ArticlesNonModifiables = New System.Windows.Forms.Panel()
        Me.Lbl_AvertArticleNonModifiable = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Btn_PrintAnomalieCheque = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Btn_PrintRelance = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Btn_Supprimer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Btn_Reedition = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.dGrid_Editions = New GallaTor.Winforms.Krypton.Controls.DataGridView()
        Me.Col_LblRelance = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_LblTypeEdition = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_DtHeEdition = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_Libelle = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_CdReponse = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PicBox_Avertissement = New System.Windows.Forms.PictureBox()
        Me.KryptonHeaderGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me.ListBox_Rubriques = New ComponentFactory.Krypton.Toolkit.KryptonListBox()
        Me.KryptonHeaderGroup2 = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me.Txt_StatutTxt = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.Btn_Annuler = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Btn_Enregistrer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.HeadGrp_Main = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me.Btn_Fermer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Lbl_Avertissement = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Pan_AvertModifInterdite = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Pan_SuiviFacture = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.DtPick_DtPrel = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
        Me.txtTypeRelance = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.txtDtDernRelance = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
        Me.txtDtRejetPrel = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
        Me.DtPick_Valeur = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
        Me.txtCotisation = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.Pan_Editions = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.btnImprDetailTitre = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Lbl_TitGridEditions = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Pan_SuiviPaiement = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.SubPan_Paiements = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.Lbl_TitGridPaiements = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.dGrid_Paiements = New GallaTor.Winforms.Krypton.Controls.DataGridView()
        Me.Pan_DetailArticles = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.SubPan_Articles = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.Lbl_TitGridArticles = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Pan_Destinataire = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.txtCommune = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.txtCodePostal = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.txtDistributionSpeciale = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.txtPays = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.txtAdressePrincipale = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.txtComplementAdresse = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.txtDestinataire2 = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.txtDestinataire1 = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.ctlDetenteur = New Lordaren.Winforms.Krypton.Controls.TiersDetenteurSelector()
        Me.tabPanels = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.TabPage6 = New System.Windows.Forms.TabPage()
        Me.Pan_Diminutions = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.Lbl_TitGridDiminutions = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonButton1 = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.dGrid_Diminutions = New GallaTor.Winforms.Krypton.Controls.DataGridView()
        Me.LibelleTotalHT = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LibelleTotalTva = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LibelleTotalTtc = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NombreUbe = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.EspeceCVO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Commentaire = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dBindDiminutions = New System.Windows.Forms.BindingSource(Me.components)
        Me.KryptonButton2 = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.KryptonButton3 = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.KryptonButton4 = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.ucMajPaiement = New Lordaren.Facturation.Winforms.Krypton.Controls.CtlFactureMajPaiement()
        Me.Col_DtPaiement = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_MontantPaye = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_DtValidation = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_LibTypeValidation = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_LibBordereau = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_LibTypePaiement = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_Detail = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.dBindArticles, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dBindFacture, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dBindEditions, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dBindPaiements, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Txt_Prestation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Txt_TypeFacture, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Txt_Annee, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Txt_Organisme, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Txt_Observations, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Txt_NbArticles, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Txt_TotalTVA, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Txt_TotalTTC, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Txt_OrigineCreation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Txt_LotPaiement, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Txt_Commande, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DtPick_DtTitre, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DtPick_DtAnnulation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DtPick_DtMiseEnFact, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DtPick_Creation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DtPick_DtLimitePaiement, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Txt_MotifAnnulation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Txt_UserAnnulation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Txt_NumTitre, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Txt_ResteAPayerTTC, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Txt_TotalPayeTTC, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Txt_TotalHT, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Txt_NumOrdre, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Txt_NumDemFacturation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Txt_UserCreation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Txt_SectCL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.uTiers_NumTiers, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dGrid_Articles, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Pan_ArticlesNonModifiables.SuspendLayout()
        CType(Me.dGrid_Editions, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicBox_Avertissement, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonHeaderGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonHeaderGroup1.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonHeaderGroup1.Panel.SuspendLayout()
        Me.KryptonHeaderGroup1.SuspendLayout()
        CType(Me.KryptonHeaderGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonHeaderGroup2.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonHeaderGroup2.Panel.SuspendLayout()
        Me.KryptonHeaderGroup2.SuspendLayout()
        CType(Me.Txt_StatutTxt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HeadGrp_Main, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HeadGrp_Main.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.HeadGrp_Main.SuspendLayout()
        CType(Me.Pan_AvertModifInterdite, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Pan_AvertModifInterdite.SuspendLayout()
        CType(Me.Pan_SuiviFacture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Pan_SuiviFacture.SuspendLayout()
        CType(Me.DtPick_DtPrel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtTypeRelance, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDtDernRelance, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDtRejetPrel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DtPick_Valeur, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtCotisation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pan_Editions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Pan_Editions.SuspendLayout()
        CType(Me.Pan_SuiviPaiement, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Pan_SuiviPaiement.SuspendLayout()
        CType(Me.SubPan_Paiements, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SubPan_Paiements.SuspendLayout()
        CType(Me.dGrid_Paiements, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pan_DetailArticles, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Pan_DetailArticles.SuspendLayout()
        CType(Me.SubPan_Articles, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SubPan_Articles.SuspendLayout()
        CType(Me.Pan_Destinataire, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Pan_Destinataire.SuspendLayout()
        CType(Me.txtCommune, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtCodePostal, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDistributionSpeciale, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtPays, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtAdressePrincipale, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtComplementAdresse, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDestinataire2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDestinataire1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ctlDetenteur, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabPanels.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        CType(Me.Pan_Diminutions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Pan_Diminutions.SuspendLayout()
        CType(Me.dGrid_Diminutions, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dBindDiminutions, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ucMajPaiement, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "page.ico")
        Me.ImageList1.Images.SetKeyName(1, "DUDE.ICO")
        Me.ImageList1.Images.SetKeyName(2, "package.ico")
        Me.ImageList1.Images.SetKeyName(3, "PRINTER3.ICO")
        Me.ImageList1.Images.SetKeyName(4, "money.ico")
        Me.ImageList1.Images.SetKeyName(5, "DEL.ico")
        '
        'dBindArticles
        '
        Me.dBindArticles.AllowNew = False
        Me.dBindArticles.DataMember = "Articles"
        Me.dBindArticles.DataSource = Me.dBindFacture
        Me.dBindArticles.Filter = ""
        '
        'dBindFacture
        '
        Me.dBindFacture.DataSource = GetType(Global.Lordaren.Facturation.Objets.Facture)
        '
        'dBindEditions
        '
        Me.dBindEditions.AllowNew = False
        Me.dBindEditions.DataMember = "EditViews"
        Me.dBindEditions.DataSource = Me.dBindFacture
        '
        'dBindPaiements
        '
        Me.dBindPaiements.AllowNew = False
        Me.dBindPaiements.DataMember = "Paiements"
        Me.dBindPaiements.DataSource = Me.dBindFacture
        '
        'Txt_Prestation
        '
        Me.Txt_Prestation.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
        Me.Txt_Prestation.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindFacture, "LibelleTypePrestation", True))
        Me.Txt_Prestation.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_Prestation.Location = New System.Drawing.Point(268, 7)
        Me.Txt_Prestation.MaxLength = 32767
        Me.Txt_Prestation.Name = "Txt_Prestation"
        Me.Txt_Prestation.ReadOnly = True
        Me.Txt_Prestation.ShowLabel = False
        Me.Txt_Prestation.Size = New System.Drawing.Size(312, 19)
        Me.Txt_Prestation.TabIndex = 5
        Me.Txt_Prestation.TextBackColor = System.Drawing.Color.Empty
        '
        'Txt_TypeFacture
        '
        Me.Txt_TypeFacture.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
        Me.Txt_TypeFacture.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindFacture, "LibelleTypeFacture", True))
        Me.Txt_TypeFacture.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_TypeFacture.LabelText = "Type"
        Me.Txt_TypeFacture.Location = New System.Drawing.Point(163, 7)
        Me.Txt_TypeFacture.MaxLength = 32767
        Me.Txt_TypeFacture.Name = "Txt_TypeFacture"
        Me.Txt_TypeFacture.ReadOnly = True
        Me.Txt_TypeFacture.Size = New System.Drawing.Size(99, 19)
        Me.Txt_TypeFacture.TabIndex = 4
        Me.Txt_TypeFacture.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.Txt_TypeFacture.TextBackColor = System.Drawing.Color.Empty
        '
        'Txt_Annee
        '
        Me.Txt_Annee.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
        Me.Txt_Annee.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindFacture, "LibelleAnnee", True))
        Me.Txt_Annee.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_Annee.LabelText = "Année"
        Me.Txt_Annee.Location = New System.Drawing.Point(72, 7)
        Me.Txt_Annee.MaxLength = 32767
        Me.Txt_Annee.Name = "Txt_Annee"
        Me.Txt_Annee.ReadOnly = True
        Me.Txt_Annee.Size = New System.Drawing.Size(85, 19)
        Me.Txt_Annee.TabIndex = 2
        Me.Txt_Annee.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.Txt_Annee.TextBackColor = System.Drawing.Color.Empty
        '
        'Txt_Organisme
        '
        Me.Txt_Organisme.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
        Me.Txt_Organisme.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindFacture, "LibelleOrganismeNomCourt", True))
        Me.Txt_Organisme.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_Organisme.Location = New System.Drawing.Point(5, 7)
        Me.Txt_Organisme.MaxLength = 32767
        Me.Txt_Organisme.Name = "Txt_Organisme"
        Me.Txt_Organisme.ReadOnly = True
        Me.Txt_Organisme.ShowLabel = False
        Me.Txt_Organisme.Size = New System.Drawing.Size(63, 19)
        Me.Txt_Organisme.TabIndex = 0
        Me.Txt_Organisme.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.Txt_Organisme.TextBackColor = System.Drawing.Color.Empty
        '
        'Txt_Observations
        '
        Me.Txt_Observations.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
        Me.Txt_Observations.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindFacture, "Observations", True))
        Me.Txt_Observations.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_Observations.LabelText = "Observations"
        Me.Txt_Observations.Location = New System.Drawing.Point(9, 176)
        Me.Txt_Observations.MaxLength = 50
        Me.Txt_Observations.Multiline = True
        Me.Txt_Observations.Name = "Txt_Observations"
        Me.Txt_Observations.Size = New System.Drawing.Size(571, 32)
        Me.Txt_Observations.TabIndex = 36
        Me.Txt_Observations.TextBackColor = System.Drawing.Color.Empty
        '
        'Txt_NbArticles
        '
        Me.Txt_NbArticles.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
        Me.Txt_NbArticles.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindFacture, "NombreArticles", True))
        Me.Txt_NbArticles.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_NbArticles.LabelText = "Nb. articles"
        Me.Txt_NbArticles.Location = New System.Drawing.Point(9, 53)
        Me.Txt_NbArticles.MaxLength = 32767
        Me.Txt_NbArticles.Name = "Txt_NbArticles"
        Me.Txt_NbArticles.ReadOnly = True
        Me.Txt_NbArticles.Size = New System.Drawing.Size(112, 19)
        Me.Txt_NbArticles.TabIndex = 7
        Me.Txt_NbArticles.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.Txt_NbArticles.TextBackColor = System.Drawing.Color.Empty
        '
        'Txt_TotalTVA
        '
        Me.Txt_TotalTVA.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
        Me.Txt_TotalTVA.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindFacture, "LibelleTotalTva", True))
        Me.Txt_TotalTVA.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_TotalTVA.LabelText = "Total TVA"
        Me.Txt_TotalTVA.Location = New System.Drawing.Point(305, 26)
        Me.Txt_TotalTVA.MaxLength = 32767
        Me.Txt_TotalTVA.Name = "Txt_TotalTVA"
        Me.Txt_TotalTVA.ReadOnly = True
        Me.Txt_TotalTVA.Size = New System.Drawing.Size(131, 19)
        Me.Txt_TotalTVA.TabIndex = 11
        Me.Txt_TotalTVA.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.Txt_TotalTVA.TextBackColor = System.Drawing.Color.Empty
        '
        'Txt_TotalTTC
        '
        Me.Txt_TotalTTC.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
        Me.Txt_TotalTTC.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindFacture, "LibelleTotalTtc", True))
        Me.Txt_TotalTTC.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_TotalTTC.LabelText = "Total TTC"
        Me.Txt_TotalTTC.Location = New System.Drawing.Point(442, 26)
        Me.Txt_TotalTTC.MaxLength = 32767
        Me.Txt_TotalTTC.Name = "Txt_TotalTTC"
        Me.Txt_TotalTTC.ReadOnly = True
        Me.Txt_TotalTTC.Size = New System.Drawing.Size(138, 19)
        Me.Txt_TotalTTC.TabIndex = 13
        Me.Txt_TotalTTC.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.Txt_TotalTTC.TextBackColor = System.Drawing.Color.Empty
        '
        'Txt_OrigineCreation
        '
        Me.Txt_OrigineCreation.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
        Me.Txt_OrigineCreation.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindFacture, "LibelleOrigineCreation", True))
        Me.Txt_OrigineCreation.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_OrigineCreation.LabelText = "suite à"
        Me.Txt_OrigineCreation.Location = New System.Drawing.Point(343, 3)
        Me.Txt_OrigineCreation.MaxLength = 32767
        Me.Txt_OrigineCreation.Name = "Txt_OrigineCreation"
        Me.Txt_OrigineCreation.ReadOnly = True
        Me.Txt_OrigineCreation.Size = New System.Drawing.Size(237, 19)
        Me.Txt_OrigineCreation.TabIndex = 5
        Me.Txt_OrigineCreation.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.Txt_OrigineCreation.TextBackColor = System.Drawing.Color.Empty
        '
        'Txt_LotPaiement
        '
        Me.Txt_LotPaiement.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
        Me.Txt_LotPaiement.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindFacture, "LibelleLotPaiementsComplet", True))
        Me.Txt_LotPaiement.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_LotPaiement.LabelText = "Paiement intégré au lot n°"
        Me.Txt_LotPaiement.Location = New System.Drawing.Point(358, 102)
        Me.Txt_LotPaiement.MaxLength = 32767
        Me.Txt_LotPaiement.Name = "Txt_LotPaiement"
        Me.Txt_LotPaiement.ReadOnly = True
        Me.Txt_LotPaiement.Size = New System.Drawing.Size(222, 19)
        Me.Txt_LotPaiement.TabIndex = 28
        Me.Txt_LotPaiement.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.Txt_LotPaiement.TextBackColor = System.Drawing.Color.Empty
        '
        'Txt_Commande
        '
        Me.Txt_Commande.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
        Me.Txt_Commande.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindFacture, "LibelleNumCommandeComplet", True))
        Me.Txt_Commande.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_Commande.LabelText = "Commande n°"
        Me.Txt_Commande.Location = New System.Drawing.Point(130, 53)
        Me.Txt_Commande.MaxLength = 32767
        Me.Txt_Commande.Name = "Txt_Commande"
        Me.Txt_Commande.ReadOnly = True
        Me.Txt_Commande.Size = New System.Drawing.Size(169, 19)
        Me.Txt_Commande.TabIndex = 15
        Me.Txt_Commande.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.Txt_Commande.TextBackColor = System.Drawing.Color.Empty
        '
        'DtPick_DtTitre
        '
        Me.DtPick_DtTitre.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
        Me.DtPick_DtTitre.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindFacture, "DateTitre", True))
        Me.DtPick_DtTitre.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DtPick_DtTitre.LabelText = "du"
        Me.DtPick_DtTitre.Location = New System.Drawing.Point(343, 128)
        Me.DtPick_DtTitre.MaxDate = New Date(9998, 12, 31, 0, 0, 0, 0)
        Me.DtPick_DtTitre.MinDate = New Date(1753, 1, 1, 0, 0, 0, 0)
        Me.DtPick_DtTitre.Name = "DtPick_DtTitre"
        Me.DtPick_DtTitre.ReadOnly = True
        Me.DtPick_DtTitre.Size = New System.Drawing.Size(109, 18)
        Me.DtPick_DtTitre.TabIndex = 34
        '
        'DtPick_DtAnnulation
        '
        Me.DtPick_DtAnnulation.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
        Me.DtPick_DtAnnulation.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindFacture, "DateAnnulation", True))
        Me.DtPick_DtAnnulation.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DtPick_DtAnnulation.LabelText = "le"
        Me.DtPick_DtAnnulation.Location = New System.Drawing.Point(112, 214)
        Me.DtPick_DtAnnulation.MaxDate = New Date(9998, 12, 31, 0, 0, 0, 0)
        Me.DtPick_DtAnnulation.MinDate = New Date(1753, 1, 1, 0, 0, 0, 0)
        Me.DtPick_DtAnnulation.Name = "DtPick_DtAnnulation"
        Me.DtPick_DtAnnulation.ReadOnly = True
        Me.DtPick_DtAnnulation.Size = New System.Drawing.Size(105, 18)
        Me.DtPick_DtAnnulation.TabIndex = 39
        '
        'DtPick_DtMiseEnFact
        '
        Me.DtPick_DtMiseEnFact.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
        Me.DtPick_DtMiseEnFact.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindFacture, "DateMiseFacturation", True))
        Me.DtPick_DtMiseEnFact.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DtPick_DtMiseEnFact.LabelText = "Mis en facturation le"
        Me.DtPick_DtMiseEnFact.Location = New System.Drawing.Point(9, 77)
        Me.DtPick_DtMiseEnFact.MaxDate = New Date(9998, 12, 31, 0, 0, 0, 0)
        Me.DtPick_DtMiseEnFact.MinDate = New Date(1753, 1, 1, 0, 0, 0, 0)
        Me.DtPick_DtMiseEnFact.Name = "DtPick_DtMiseEnFact"
        Me.DtPick_DtMiseEnFact.ReadOnly = True
        Me.DtPick_DtMiseEnFact.Size = New System.Drawing.Size(199, 18)
        Me.DtPick_DtMiseEnFact.TabIndex = 18
        '
        'DtPick_Creation
        '
        Me.DtPick_Creation.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
        Me.DtPick_Creation.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindFacture, "DateCreation", True))
        Me.DtPick_Creation.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DtPick_Creation.LabelText = "Créé le"
        Me.DtPick_Creation.Location = New System.Drawing.Point(8, 3)
        Me.DtPick_Creation.MaxDate = New Date(9998, 12, 31, 0, 0, 0, 0)
        Me.DtPick_Creation.MinDate = New Date(1753, 1, 1, 0, 0, 0, 0)
        Me.DtPick_Creation.Name = "DtPick_Creation"
        Me.DtPick_Creation.ReadOnly = True
        Me.DtPick_Creation.Size = New System.Drawing.Size(130, 18)
        Me.DtPick_Creation.TabIndex = 1
        '
        'DtPick_DtLimitePaiement
        '
        Me.DtPick_DtLimitePaiement.BackColor = System.Drawing.Color.Transparent
        Me.DtPick_DtLimitePaiement.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
        Me.DtPick_DtLimitePaiement.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindFacture, "DateLimitePaiement", True))
        Me.DtPick_DtLimitePaiement.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DtPick_DtLimitePaiement.LabelText = "Date limite de règlement"
        Me.DtPick_DtLimitePaiement.Location = New System.Drawing.Point(358, 77)
        Me.DtPick_DtLimitePaiement.MaxDate = New Date(9998, 12, 31, 0, 0, 0, 0)
        Me.DtPick_DtLimitePaiement.MinDate = New Date(1753, 1, 1, 0, 0, 0, 0)
        Me.DtPick_DtLimitePaiement.Name = "DtPick_DtLimitePaiement"
        Me.DtPick_DtLimitePaiement.ReadOnly = True
        Me.DtPick_DtLimitePaiement.Size = New System.Drawing.Size(222, 18)
        Me.DtPick_DtLimitePaiement.TabIndex = 22
        '
        'Txt_MotifAnnulation
        '
        Me.Txt_MotifAnnulation.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
        Me.Txt_MotifAnnulation.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindFacture, "MotifAnnulation", True))
        Me.Txt_MotifAnnulation.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_MotifAnnulation.LabelText = "Motif"
        Me.Txt_MotifAnnulation.Location = New System.Drawing.Point(347, 214)
        Me.Txt_MotifAnnulation.MaxLength = 50
        Me.Txt_MotifAnnulation.Name = "Txt_MotifAnnulation"
        Me.Txt_MotifAnnulation.Size = New System.Drawing.Size(233, 19)
        Me.Txt_MotifAnnulation.TabIndex = 43
        Me.Txt_MotifAnnulation.TextBackColor = System.Drawing.Color.Empty
        '
        'Txt_UserAnnulation
        '
        Me.Txt_UserAnnulation.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
        Me.Txt_UserAnnulation.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindFacture, "UserAnnulation", True))
        Me.Txt_UserAnnulation.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_UserAnnulation.LabelText = "par"
        Me.Txt_UserAnnulation.Location = New System.Drawing.Point(222, 214)
        Me.Txt_UserAnnulation.MaxLength = 32767
        Me.Txt_UserAnnulation.Name = "Txt_UserAnnulation"
        Me.Txt_UserAnnulation.ReadOnly = True
        Me.Txt_UserAnnulation.Size = New System.Drawing.Size(119, 19)
        Me.Txt_UserAnnulation.TabIndex = 41
        Me.Txt_UserAnnulation.TextBackColor = System.Drawing.Color.Empty
        '
        'Txt_NumTitre
        '
        Me.Txt_NumTitre.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
        Me.Txt_NumTitre.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindFacture, "LibelleNumeroTitreComplet", True))
        Me.Txt_NumTitre.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_NumTitre.LabelText = "Titre n°"
        Me.Txt_NumTitre.Location = New System.Drawing.Point(201, 127)
        Me.Txt_NumTitre.MaxLength = 32767
        Me.Txt_NumTitre.Name = "Txt_NumTitre"
        Me.Txt_NumTitre.ReadOnly = True
        Me.Txt_NumTitre.Size = New System.Drawing.Size(136, 19)
        Me.Txt_NumTitre.TabIndex = 32
        Me.Txt_NumTitre.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.Txt_NumTitre.TextBackColor = System.Drawing.Color.Empty
        '
        'Txt_ResteAPayerTTC
        '
        Me.Txt_ResteAPayerTTC.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
        Me.Txt_ResteAPayerTTC.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindFacture, "RestePayer", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, "C2", New System.Globalization.CultureInfo("fr-FR")))
        Me.Txt_ResteAPayerTTC.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_ResteAPayerTTC.LabelText = "Reste à payer"
        Me.Txt_ResteAPayerTTC.Location = New System.Drawing.Point(203, 102)
        Me.Txt_ResteAPayerTTC.MaxLength = 32767
        Me.Txt_ResteAPayerTTC.Name = "Txt_ResteAPayerTTC"
        Me.Txt_ResteAPayerTTC.ReadOnly = True
        Me.Txt_ResteAPayerTTC.Size = New System.Drawing.Size(149, 19)
        Me.Txt_ResteAPayerTTC.TabIndex = 26
        Me.Txt_ResteAPayerTTC.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.Txt_ResteAPayerTTC.TextBackColor = System.Drawing.Color.Empty
        '
        'Txt_TotalPayeTTC
        '
        Me.Txt_TotalPayeTTC.BackColor = System.Drawing.SystemColors.Control
        Me.Txt_TotalPayeTTC.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
        Me.Txt_TotalPayeTTC.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindFacture, "TotalPaye", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, "C2", New System.Globalization.CultureInfo("fr-FR")))
        Me.Txt_TotalPayeTTC.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_TotalPayeTTC.LabelText = "Montant déjà payé"
        Me.Txt_TotalPayeTTC.Location = New System.Drawing.Point(8, 102)
        Me.Txt_TotalPayeTTC.MaxLength = 32767
        Me.Txt_TotalPayeTTC.Name = "Txt_TotalPayeTTC"
        Me.Txt_TotalPayeTTC.ReadOnly = True
        Me.Txt_TotalPayeTTC.Size = New System.Drawing.Size(189, 19)
        Me.Txt_TotalPayeTTC.TabIndex = 24
        Me.Txt_TotalPayeTTC.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.Txt_TotalPayeTTC.TextBackColor = System.Drawing.Color.Empty
        '
        'Txt_TotalHT
        '
        Me.Txt_TotalHT.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
        Me.Txt_TotalHT.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindFacture, "LibelleTotalHT", True))
        Me.Txt_TotalHT.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_TotalHT.LabelText = "Total HT"
        Me.Txt_TotalHT.Location = New System.Drawing.Point(181, 26)
        Me.Txt_TotalHT.MaxLength = 32767
        Me.Txt_TotalHT.Name = "Txt_TotalHT"
        Me.Txt_TotalHT.ReadOnly = True
        Me.Txt_TotalHT.Size = New System.Drawing.Size(118, 19)
        Me.Txt_TotalHT.TabIndex = 9
        Me.Txt_TotalHT.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.Txt_TotalHT.TextBackColor = System.Drawing.Color.Empty
        '
        'Txt_NumOrdre
        '
        Me.Txt_NumOrdre.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
        Me.Txt_NumOrdre.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindFacture, "NumeroOrdre", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, "0000", New System.Globalization.CultureInfo("fr-FR")))
        Me.Txt_NumOrdre.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_NumOrdre.LabelText = "sous le n°"
        Me.Txt_NumOrdre.Location = New System.Drawing.Point(214, 77)
        Me.Txt_NumOrdre.MaxLength = 32767
        Me.Txt_NumOrdre.Name = "Txt_NumOrdre"
        Me.Txt_NumOrdre.ReadOnly = True
        Me.Txt_NumOrdre.Size = New System.Drawing.Size(136, 19)
        Me.Txt_NumOrdre.TabIndex = 20
        Me.Txt_NumOrdre.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.Txt_NumOrdre.TextBackColor = System.Drawing.Color.Empty
        '
        'Txt_NumDemFacturation
        '
        Me.Txt_NumDemFacturation.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
        Me.Txt_NumDemFacturation.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindFacture, "LibelleNumeroDemandeComplet", True))
        Me.Txt_NumDemFacturation.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_NumDemFacturation.LabelText = "Demande de fact. n°"
        Me.Txt_NumDemFacturation.Location = New System.Drawing.Point(9, 127)
        Me.Txt_NumDemFacturation.MaxLength = 32767
        Me.Txt_NumDemFacturation.Name = "Txt_NumDemFacturation"
        Me.Txt_NumDemFacturation.ReadOnly = True
        Me.Txt_NumDemFacturation.Size = New System.Drawing.Size(188, 19)
        Me.Txt_NumDemFacturation.TabIndex = 30
        Me.Txt_NumDemFacturation.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.Txt_NumDemFacturation.TextBackColor = System.Drawing.Color.Empty
        '
        'Txt_UserCreation
        '
        Me.Txt_UserCreation.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
        Me.Txt_UserCreation.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindFacture, "UserCreation", True))
        Me.Txt_UserCreation.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_UserCreation.LabelText = "par l'utilisateur"
        Me.Txt_UserCreation.Location = New System.Drawing.Point(144, 3)
        Me.Txt_UserCreation.MaxLength = 32767
        Me.Txt_UserCreation.Name = "Txt_UserCreation"
        Me.Txt_UserCreation.ReadOnly = True
        Me.Txt_UserCreation.Size = New System.Drawing.Size(193, 19)
        Me.Txt_UserCreation.TabIndex = 3
        Me.Txt_UserCreation.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.Txt_UserCreation.TextBackColor = System.Drawing.Color.Empty
        '
        'Ck_Annule
        '
        Me.Ck_Annule.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.dBindFacture, "Annule", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.Ck_Annule.Location = New System.Drawing.Point(8, 215)
        Me.Ck_Annule.Name = "Ck_Annule"
        Me.Ck_Annule.Size = New System.Drawing.Size(105, 16)
        Me.Ck_Annule.TabIndex = 37
        Me.Ck_Annule.Values.Text = "Facture annulée"
        '
        'Txt_SectCL
        '
        Me.Txt_SectCL.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
        Me.Txt_SectCL.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindFacture, "SecteurCL", True))
        Me.Txt_SectCL.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_SectCL.LabelText = "Sect. CL"
        Me.Txt_SectCL.Location = New System.Drawing.Point(487, 51)
        Me.Txt_SectCL.MaxLength = 3
        Me.Txt_SectCL.Name = "Txt_SectCL"
        Me.Txt_SectCL.Size = New System.Drawing.Size(93, 19)
        Me.Txt_SectCL.TabIndex = 3
        Me.Txt_SectCL.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.Txt_SectCL.TextBackColor = System.Drawing.Color.Empty
        '
        'Btn_RechargerAdresse
        '
        Me.Btn_RechargerAdresse.Location = New System.Drawing.Point(446, 3)
        Me.Btn_RechargerAdresse.Name = "Btn_RechargerAdresse"
        Me.Btn_RechargerAdresse.Size = New System.Drawing.Size(136, 26)
        Me.Btn_RechargerAdresse.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.Btn_RechargerAdresse.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.Btn_RechargerAdresse.TabIndex = 12
        Me.Btn_RechargerAdresse.Values.Image = CType(resources.GetObject("Btn_RechargerAdresse.Values.Image"), System.Drawing.Image)
        Me.Btn_RechargerAdresse.Values.Text = "Recharger l'adresse"
        '
        'Lbl_Tiers
        '
        Me.Lbl_Tiers.Location = New System.Drawing.Point(14, 7)
        Me.Lbl_Tiers.Name = "Lbl_Tiers"
        Me.Lbl_Tiers.Size = New System.Drawing.Size(73, 16)
        Me.Lbl_Tiers.TabIndex = 0
        Me.Lbl_Tiers.Values.Text = "Tiers facturé"
        '
        'uTiers_NumTiers
        '
        Me.uTiers_NumTiers.AutoLoadTiers = False
        Me.uTiers_NumTiers.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
        Me.uTiers_NumTiers.DataBindings.Add(New System.Windows.Forms.Binding("NumeroTiers", Me.dBindFacture, "NumeroTiers", True))
        Me.uTiers_NumTiers.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.uTiers_NumTiers.Location = New System.Drawing.Point(86, 7)
        Me.uTiers_NumTiers.MaxLength = 8
        Me.uTiers_NumTiers.Name = "uTiers_NumTiers"
        Me.uTiers_NumTiers.NumeroTiers = CType(resources.GetObject("uTiers_NumTiers.NumeroTiers"), Lordaren.InterServices.Objets.IdentifiantTiers)
        Me.uTiers_NumTiers.NumTiersEnabled = False
        Me.uTiers_NumTiers.Size = New System.Drawing.Size(103, 20)
        Me.uTiers_NumTiers.TabIndex = 1
        '
        'dGrid_Articles
        '
        Me.dGrid_Articles.AllowUserToAddRows = False
        Me.dGrid_Articles.AllowUserToDeleteRows = False
        Me.dGrid_Articles.AllowUserToResizeColumns = False
        Me.dGrid_Articles.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(198, Byte), Integer))
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.White
        Me.dGrid_Articles.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dGrid_Articles.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dGrid_Articles.AutoGenerateColumns = False
        Me.dGrid_Articles.CausesValidation = False
        Me.dGrid_Articles.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_NbElement, Me.Col_LibArticle, Me.Col_PrixUnitHT, Me.TauxRemise, Me.MontantUnitTotalHT, Me.Col_TotalHT, Me.Col_TauxTVA, Me.Col_TotalTVA, Me.Col_TotalTTC, Me.Col_Observations})
        Me.dGrid_Articles.DataSource = Me.dBindArticles
        Me.dGrid_Articles.DisableContextMenu = False
        Me.dGrid_Articles.DisableTopLeftMenu = False
        Me.dGrid_Articles.Location = New System.Drawing.Point(7, 22)
        Me.dGrid_Articles.Name = "dGrid_Articles"
        Me.dGrid_Articles.ReadOnly = True
        Me.dGrid_Articles.RowHeadersWidth = 20
        Me.dGrid_Articles.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dGrid_Articles.Size = New System.Drawing.Size(575, 175)
        Me.dGrid_Articles.TabIndex = 0
        Me.dGrid_Articles.VirtualMode = True
        '
        'Col_NbElement
        '
        Me.Col_NbElement.DataPropertyName = "NombreElement"
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle2.Format = "N3"
        DataGridViewCellStyle2.NullValue = Nothing
        Me.Col_NbElement.DefaultCellStyle = DataGridViewCellStyle2
        Me.Col_NbElement.HeaderText = "Nb"
        Me.Col_NbElement.Name = "Col_NbElement"
        Me.Col_NbElement.ReadOnly = True
        Me.Col_NbElement.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_NbElement.Width = 60
        '
        'Col_LibArticle
        '
        Me.Col_LibArticle.DataPropertyName = "TarifArticleLibelle"
        Me.Col_LibArticle.HeaderText = "Article"
        Me.Col_LibArticle.Name = "Col_LibArticle"
        Me.Col_LibArticle.ReadOnly = True
        Me.Col_LibArticle.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_LibArticle.Width = 160
        '
        'Col_PrixUnitHT
        '
        Me.Col_PrixUnitHT.DataPropertyName = "MontantUnitBrutHT"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle3.Format = "C3"
        DataGridViewCellStyle3.NullValue = Nothing
        Me.Col_PrixUnitHT.DefaultCellStyle = DataGridViewCellStyle3
        Me.Col_PrixUnitHT.HeaderText = "Px Unit."
        Me.Col_PrixUnitHT.Name = "Col_PrixUnitHT"
        Me.Col_PrixUnitHT.ReadOnly = True
        Me.Col_PrixUnitHT.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_PrixUnitHT.Width = 70
        '
        'TauxRemise
        '
        Me.TauxRemise.DataPropertyName = "TauxRemise"
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle4.Format = "P2"
        Me.TauxRemise.DefaultCellStyle = DataGridViewCellStyle4
        Me.TauxRemise.HeaderText = "Tx Rem."
        Me.TauxRemise.Name = "TauxRemise"
        Me.TauxRemise.ReadOnly = True
        Me.TauxRemise.Width = 60
        '
        'MontantUnitTotalHT
        '
        Me.MontantUnitTotalHT.DataPropertyName = "MontantUnitTotalHT"
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle5.Format = "C3"
        Me.MontantUnitTotalHT.DefaultCellStyle = DataGridViewCellStyle5
        Me.MontantUnitTotalHT.HeaderText = "P.U Net"
        Me.MontantUnitTotalHT.Name = "MontantUnitTotalHT"
        Me.MontantUnitTotalHT.ReadOnly = True
        Me.MontantUnitTotalHT.Width = 70
        '
        'Col_TotalHT
        '
        Me.Col_TotalHT.DataPropertyName = "LibelleNetHT"
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle6.Format = "C2"
        DataGridViewCellStyle6.NullValue = Nothing
        Me.Col_TotalHT.DefaultCellStyle = DataGridViewCellStyle6
        Me.Col_TotalHT.HeaderText = "Total HT"
        Me.Col_TotalHT.Name = "Col_TotalHT"
        Me.Col_TotalHT.ReadOnly = True
        Me.Col_TotalHT.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_TotalHT.Width = 80
        '
        'Col_TauxTVA
        '
        Me.Col_TauxTVA.DataPropertyName = "TarifArticleTauxTva"
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle7.Format = "P2"
        Me.Col_TauxTVA.DefaultCellStyle = DataGridViewCellStyle7
        Me.Col_TauxTVA.HeaderText = "% Tva"
        Me.Col_TauxTVA.Name = "Col_TauxTVA"
        Me.Col_TauxTVA.ReadOnly = True
        Me.Col_TauxTVA.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_TauxTVA.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Col_TauxTVA.Width = 60
        '
        'Col_TotalTVA
        '
        Me.Col_TotalTVA.DataPropertyName = "LibelleNetTva"
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle8.Format = "C2"
        DataGridViewCellStyle8.NullValue = Nothing
        Me.Col_TotalTVA.DefaultCellStyle = DataGridViewCellStyle8
        Me.Col_TotalTVA.HeaderText = "Total TVA"
        Me.Col_TotalTVA.Name = "Col_TotalTVA"
        Me.Col_TotalTVA.ReadOnly = True
        Me.Col_TotalTVA.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_TotalTVA.Width = 80
        '
        'Col_TotalTTC
        '
        Me.Col_TotalTTC.DataPropertyName = "LibelleNetTtc"
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle9.Format = "C2"
        DataGridViewCellStyle9.NullValue = Nothing
        Me.Col_TotalTTC.DefaultCellStyle = DataGridViewCellStyle9
        Me.Col_TotalTTC.HeaderText = "Total TTC"
        Me.Col_TotalTTC.Name = "Col_TotalTTC"
        Me.Col_TotalTTC.ReadOnly = True
        Me.Col_TotalTTC.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_TotalTTC.Width = 80
        '
        'Col_Observations
        '
        Me.Col_Observations.DataPropertyName = "Observations"
        Me.Col_Observations.HeaderText = "Observations"
        Me.Col_Observations.Name = "Col_Observations"
        Me.Col_Observations.ReadOnly = True
        Me.Col_Observations.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_Observations.Width = 150
        '
        'Pan_ArticlesNonModifiables
        '
        Me.Pan_ArticlesNonModifiables.BackColor = System.Drawing.Color.Transparent
        Me.Pan_ArticlesNonModifiables.Controls.Add(Me.Lbl_AvertArticleNonModifiable)
        Me.Pan_ArticlesNonModifiables.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Pan_ArticlesNonModifiables.Location = New System.Drawing.Point(0, 206)
        Me.Pan_ArticlesNonModifiables.Name = "Pan_ArticlesNonModifiables"
        Me.Pan_ArticlesNonModifiables.Size = New System.Drawing.Size(588, 38)
        Me.Pan_ArticlesNonModifiables.TabIndex = 2
        '
        'Lbl_AvertArticleNonModifiable
        '
        Me.Lbl_AvertArticleNonModifiable.AutoSize = False
        Me.Lbl_AvertArticleNonModifiable.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Lbl_AvertArticleNonModifiable.ForeColor = System.Drawing.Color.DarkRed
        Me.Lbl_AvertArticleNonModifiable.Location = New System.Drawing.Point(0, 0)
        Me.Lbl_AvertArticleNonModifiable.Name = "Lbl_AvertArticleNonModifiable"
        Me.Lbl_AvertArticleNonModifiable.Size = New System.Drawing.Size(588, 38)
        Me.Lbl_AvertArticleNonModifiable.StateCommon.ShortText.Color1 = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Lbl_AvertArticleNonModifiable.StateCommon.ShortText.MultiLine = ComponentFactory.Krypton.Toolkit.InheritBool.[True]
        Me.Lbl_AvertArticleNonModifiable.StateCommon.ShortText.MultiLineH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.Lbl_AvertArticleNonModifiable.TabIndex = 0
        Me.Lbl_AvertArticleNonModifiable.Values.Text = resources.GetString("Lbl_AvertArticleNonModifiable.Values.Text")
        '
        'Btn_PrintAnomalieCheque
        '
        Me.Btn_PrintAnomalieCheque.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Btn_PrintAnomalieCheque.Location = New System.Drawing.Point(7, 211)
        Me.Btn_PrintAnomalieCheque.Name = "Btn_PrintAnomalieCheque"
        Me.Btn_PrintAnomalieCheque.Size = New System.Drawing.Size(146, 29)
        Me.Btn_PrintAnomalieCheque.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.Btn_PrintAnomalieCheque.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.Btn_PrintAnomalieCheque.TabIndex = 2
        Me.Btn_PrintAnomalieCheque.Values.Image = CType(resources.GetObject("Btn_PrintAnomalieCheque.Values.Image"), System.Drawing.Image)
        Me.Btn_PrintAnomalieCheque.Values.Text = "Imp. lettre ano. chèque"
        '
        'Btn_PrintRelance
        '
        Me.Btn_PrintRelance.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Btn_PrintRelance.Location = New System.Drawing.Point(159, 212)
        Me.Btn_PrintRelance.Name = "Btn_PrintRelance"
        Me.Btn_PrintRelance.Size = New System.Drawing.Size(101, 29)
        Me.Btn_PrintRelance.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.Btn_PrintRelance.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.Btn_PrintRelance.TabIndex = 3
        Me.Btn_PrintRelance.Values.Image = CType(resources.GetObject("Btn_PrintRelance.Values.Image"), System.Drawing.Image)
        Me.Btn_PrintRelance.Values.Text = "Editer relance"
        '
        'Btn_Supprimer
        '
        Me.Btn_Supprimer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Btn_Supprimer.Enabled = False
        Me.Btn_Supprimer.Location = New System.Drawing.Point(482, 211)
        Me.Btn_Supprimer.Name = "Btn_Supprimer"
        Me.Btn_Supprimer.Size = New System.Drawing.Size(100, 29)
        Me.Btn_Supprimer.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.Btn_Supprimer.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.Btn_Supprimer.TabIndex = 4
        Me.Btn_Supprimer.Values.Image = CType(resources.GetObject("Btn_Supprimer.Values.Image"), System.Drawing.Image)
        Me.Btn_Supprimer.Values.Text = "Suppr. édition"
        '
        'Btn_Reedition
        '
        Me.Btn_Reedition.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Btn_Reedition.Enabled = False
        Me.Btn_Reedition.Location = New System.Drawing.Point(266, 211)
        Me.Btn_Reedition.Name = "Btn_Reedition"
        Me.Btn_Reedition.Size = New System.Drawing.Size(95, 29)
        Me.Btn_Reedition.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.Btn_Reedition.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.Btn_Reedition.TabIndex = 1
        Me.Btn_Reedition.Values.Image = CType(resources.GetObject("Btn_Reedition.Values.Image"), System.Drawing.Image)
        Me.Btn_Reedition.Values.Text = "Réimpr. édit"
        '
        'dGrid_Editions
        '
        Me.dGrid_Editions.AllowUserToAddRows = False
        Me.dGrid_Editions.AllowUserToDeleteRows = False
        Me.dGrid_Editions.AllowUserToResizeRows = False
        DataGridViewCellStyle10.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle10.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(198, Byte), Integer))
        DataGridViewCellStyle10.SelectionForeColor = System.Drawing.Color.White
        Me.dGrid_Editions.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle10
        Me.dGrid_Editions.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dGrid_Editions.AutoGenerateColumns = False
        Me.dGrid_Editions.CausesValidation = False
        Me.dGrid_Editions.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_LblRelance, Me.Col_LblTypeEdition, Me.Col_DtHeEdition, Me.Col_Libelle, Me.Col_CdReponse})
        Me.dGrid_Editions.DataSource = Me.dBindEditions
        Me.dGrid_Editions.DisableContextMenu = False
        Me.dGrid_Editions.DisableTopLeftMenu = False
        Me.dGrid_Editions.Location = New System.Drawing.Point(7, 22)
        Me.dGrid_Editions.Name = "dGrid_Editions"
        Me.dGrid_Editions.ReadOnly = True
        Me.dGrid_Editions.RowHeadersWidth = 20
        Me.dGrid_Editions.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dGrid_Editions.Size = New System.Drawing.Size(575, 180)
        Me.dGrid_Editions.TabIndex = 0
        '
        'Col_LblRelance
        '
        Me.Col_LblRelance.DataPropertyName = "LibelleRelance"
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle11.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_LblRelance.DefaultCellStyle = DataGridViewCellStyle11
        Me.Col_LblRelance.FillWeight = 80.0!
        Me.Col_LblRelance.HeaderText = "Type édit."
        Me.Col_LblRelance.Name = "Col_LblRelance"
        Me.Col_LblRelance.ReadOnly = True
        Me.Col_LblRelance.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_LblRelance.Width = 80
        '
        'Col_LblTypeEdition
        '
        Me.Col_LblTypeEdition.DataPropertyName = "LibelleTypeEdition"
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle12.NullValue = Nothing
        Me.Col_LblTypeEdition.DefaultCellStyle = DataGridViewCellStyle12
        Me.Col_LblTypeEdition.FillWeight = 80.0!
        Me.Col_LblTypeEdition.HeaderText = "Mode sel."
        Me.Col_LblTypeEdition.Name = "Col_LblTypeEdition"
        Me.Col_LblTypeEdition.ReadOnly = True
        Me.Col_LblTypeEdition.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_LblTypeEdition.Width = 80
        '
        'Col_DtHeEdition
        '
        Me.Col_DtHeEdition.DataPropertyName = "DateHeureEdition"
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle13.Format = "G"
        DataGridViewCellStyle13.NullValue = Nothing
        Me.Col_DtHeEdition.DefaultCellStyle = DataGridViewCellStyle13
        Me.Col_DtHeEdition.FillWeight = 120.0!
        Me.Col_DtHeEdition.HeaderText = "Date/Heure"
        Me.Col_DtHeEdition.Name = "Col_DtHeEdition"
        Me.Col_DtHeEdition.ReadOnly = True
        Me.Col_DtHeEdition.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_DtHeEdition.Width = 120
        '
        'Col_Libelle
        '
        Me.Col_Libelle.DataPropertyName = "ModeleTitre"
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle14.NullValue = Nothing
        Me.Col_Libelle.DefaultCellStyle = DataGridViewCellStyle14
        Me.Col_Libelle.FillWeight = 270.0!
        Me.Col_Libelle.HeaderText = "Type d'édition"
        Me.Col_Libelle.Name = "Col_Libelle"
        Me.Col_Libelle.ReadOnly = True
        Me.Col_Libelle.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_Libelle.Width = 270
        '
        'Col_CdReponse
        '
        Me.Col_CdReponse.DataPropertyName = "CodeReponse"
        Me.Col_CdReponse.HeaderText = "CdReponse"
        Me.Col_CdReponse.Name = "Col_CdReponse"
        Me.Col_CdReponse.ReadOnly = True
        Me.Col_CdReponse.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_CdReponse.Visible = False
        '
        'PicBox_Avertissement
        '
        Me.PicBox_Avertissement.BackColor = System.Drawing.Color.Transparent
        Me.PicBox_Avertissement.Image = CType(resources.GetObject("PicBox_Avertissement.Image"), System.Drawing.Image)
        Me.PicBox_Avertissement.Location = New System.Drawing.Point(0, 2)
        Me.PicBox_Avertissement.Name = "PicBox_Avertissement"
        Me.PicBox_Avertissement.Size = New System.Drawing.Size(22, 16)
        Me.PicBox_Avertissement.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PicBox_Avertissement.TabIndex = 1
        Me.PicBox_Avertissement.TabStop = False
        '
        'KryptonHeaderGroup1
        '
        Me.KryptonHeaderGroup1.Location = New System.Drawing.Point(2, 184)
        Me.KryptonHeaderGroup1.Name = "KryptonHeaderGroup1"
        '
        'KryptonHeaderGroup1.Panel
        '
        Me.KryptonHeaderGroup1.Panel.Controls.Add(Me.ListBox_Rubriques)
        Me.KryptonHeaderGroup1.Size = New System.Drawing.Size(172, 288)
        Me.KryptonHeaderGroup1.TabIndex = 8
        Me.KryptonHeaderGroup1.ValuesPrimary.Heading = "Rubriques"
        Me.KryptonHeaderGroup1.ValuesPrimary.Image = CType(resources.GetObject("KryptonHeaderGroup1.ValuesPrimary.Image"), System.Drawing.Image)
        Me.KryptonHeaderGroup1.ValuesSecondary.Heading = "Sélectionnez une rubrique"
        '
        'ListBox_Rubriques
        '
        Me.ListBox_Rubriques.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListBox_Rubriques.Location = New System.Drawing.Point(0, 0)
        Me.ListBox_Rubriques.Name = "ListBox_Rubriques"
        Me.ListBox_Rubriques.Size = New System.Drawing.Size(170, 244)
        Me.ListBox_Rubriques.TabIndex = 0
        '
        'KryptonHeaderGroup2
        '
        Me.KryptonHeaderGroup2.HeaderVisibleSecondary = False
        Me.KryptonHeaderGroup2.Location = New System.Drawing.Point(3, 82)
        Me.KryptonHeaderGroup2.Name = "KryptonHeaderGroup2"
        '
        'KryptonHeaderGroup2.Panel
        '
        Me.KryptonHeaderGroup2.Panel.Controls.Add(Me.Txt_StatutTxt)
        Me.KryptonHeaderGroup2.Panel.Controls.Add(Me.Btn_Annuler)
        Me.KryptonHeaderGroup2.Panel.Controls.Add(Me.Btn_Enregistrer)
        Me.KryptonHeaderGroup2.Panel.Controls.Add(Me.Txt_Prestation)
        Me.KryptonHeaderGroup2.Panel.Controls.Add(Me.Txt_TypeFacture)
        Me.KryptonHeaderGroup2.Panel.Controls.Add(Me.Txt_Annee)
        Me.KryptonHeaderGroup2.Panel.Controls.Add(Me.Txt_Organisme)
        Me.KryptonHeaderGroup2.Size = New System.Drawing.Size(767, 96)
        Me.KryptonHeaderGroup2.TabIndex = 9
        Me.KryptonHeaderGroup2.ValuesPrimary.Heading = "Caractéristiques générales de la facture"
        Me.KryptonHeaderGroup2.ValuesPrimary.Image = CType(resources.GetObject("KryptonHeaderGroup2.ValuesPrimary.Image"), System.Drawing.Image)
        '
        'Txt_StatutTxt
        '
        Me.Txt_StatutTxt.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
        Me.Txt_StatutTxt.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindFacture, "LibelleStatutLong", True))
        Me.Txt_StatutTxt.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_StatutTxt.LabelText = "Statut de la facture"
        Me.Txt_StatutTxt.Location = New System.Drawing.Point(5, 39)
        Me.Txt_StatutTxt.MaxLength = 32767
        Me.Txt_StatutTxt.Name = "Txt_StatutTxt"
        Me.Txt_StatutTxt.ReadOnly = True
        Me.Txt_StatutTxt.Size = New System.Drawing.Size(575, 19)
        Me.Txt_StatutTxt.TabIndex = 14
        Me.Txt_StatutTxt.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.Txt_StatutTxt.TextBackColor = System.Drawing.Color.Empty
        '
        'Btn_Annuler
        '
        Me.Btn_Annuler.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Annuler.Location = New System.Drawing.Point(586, 37)
        Me.Btn_Annuler.Name = "Btn_Annuler"
        Me.Btn_Annuler.Size = New System.Drawing.Size(176, 25)
        Me.Btn_Annuler.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.Btn_Annuler.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.Btn_Annuler.TabIndex = 12
        Me.Btn_Annuler.Values.Image = CType(resources.GetObject("Btn_Annuler.Values.Image"), System.Drawing.Image)
        Me.Btn_Annuler.Values.Text = "Annuler les modifications"
        '
        'Btn_Enregistrer
        '
        Me.Btn_Enregistrer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Enregistrer.Location = New System.Drawing.Point(586, 6)
        Me.Btn_Enregistrer.Name = "Btn_Enregistrer"
        Me.Btn_Enregistrer.Size = New System.Drawing.Size(176, 25)
        Me.Btn_Enregistrer.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.Btn_Enregistrer.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.Btn_Enregistrer.TabIndex = 13
        Me.Btn_Enregistrer.Values.Image = CType(resources.GetObject("Btn_Enregistrer.Values.Image"), System.Drawing.Image)
        Me.Btn_Enregistrer.Values.Text = "Enregistrer les modifications"
        '
        'HeadGrp_Main
        '
        Me.HeadGrp_Main.Location = New System.Drawing.Point(180, 184)
        Me.HeadGrp_Main.Name = "HeadGrp_Main"
        Me.HeadGrp_Main.Size = New System.Drawing.Size(590, 288)
        Me.HeadGrp_Main.TabIndex = 10
        Me.HeadGrp_Main.ValuesPrimary.Image = CType(resources.GetObject("HeadGrp_Main.ValuesPrimary.Image"), System.Drawing.Image)
        '
        'Btn_Fermer
        '
        Me.Btn_Fermer.Location = New System.Drawing.Point(699, 481)
        Me.Btn_Fermer.Name = "Btn_Fermer"
        Me.Btn_Fermer.Size = New System.Drawing.Size(71, 25)
        Me.Btn_Fermer.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.Btn_Fermer.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.Btn_Fermer.TabIndex = 11
        Me.Btn_Fermer.Values.Image = CType(resources.GetObject("Btn_Fermer.Values.Image"), System.Drawing.Image)
        Me.Btn_Fermer.Values.Text = "Fermer"
        '
        'Lbl_Avertissement
        '
        Me.Lbl_Avertissement.Location = New System.Drawing.Point(28, 2)
        Me.Lbl_Avertissement.Name = "Lbl_Avertissement"
        Me.Lbl_Avertissement.Size = New System.Drawing.Size(498, 16)
        Me.Lbl_Avertissement.TabIndex = 12
        Me.Lbl_Avertissement.Values.Text = "ATTENTION : Cette facture n'est pas modifiable car vous ne disposez pas de droits " &
    "de type <{0}>"
        '
        'Pan_AvertModifInterdite
        '
        Me.Pan_AvertModifInterdite.Controls.Add(Me.PicBox_Avertissement)
        Me.Pan_AvertModifInterdite.Controls.Add(Me.Lbl_Avertissement)
        Me.Pan_AvertModifInterdite.Location = New System.Drawing.Point(2, 481)
        Me.Pan_AvertModifInterdite.Name = "Pan_AvertModifInterdite"
        Me.Pan_AvertModifInterdite.Size = New System.Drawing.Size(546, 24)
        Me.Pan_AvertModifInterdite.TabIndex = 13
        '
        'KryptonLabel1
        '
        Me.KryptonLabel1.Location = New System.Drawing.Point(0, 540)
        Me.KryptonLabel1.Name = "KryptonLabel1"
        Me.KryptonLabel1.Size = New System.Drawing.Size(444, 16)
        Me.KryptonLabel1.TabIndex = 14
        Me.KryptonLabel1.Values.Text = "Début de la zone de conception des panels (taille normale de la fenêtre : 791 x 5" &
    "70 px)"
        '
        'Pan_SuiviFacture
        '
        Me.Pan_SuiviFacture.Controls.Add(Me.DtPick_DtPrel)
        Me.Pan_SuiviFacture.Controls.Add(Me.txtTypeRelance)
        Me.Pan_SuiviFacture.Controls.Add(Me.txtDtDernRelance)
        Me.Pan_SuiviFacture.Controls.Add(Me.txtDtRejetPrel)
        Me.Pan_SuiviFacture.Controls.Add(Me.DtPick_Valeur)
        Me.Pan_SuiviFacture.Controls.Add(Me.Txt_SectCL)
        Me.Pan_SuiviFacture.Controls.Add(Me.txtCotisation)
        Me.Pan_SuiviFacture.Controls.Add(Me.Txt_Observations)
        Me.Pan_SuiviFacture.Controls.Add(Me.Ck_Annule)
        Me.Pan_SuiviFacture.Controls.Add(Me.Txt_NbArticles)
        Me.Pan_SuiviFacture.Controls.Add(Me.Txt_UserCreation)
        Me.Pan_SuiviFacture.Controls.Add(Me.Txt_TotalTVA)
        Me.Pan_SuiviFacture.Controls.Add(Me.Txt_TotalTTC)
        Me.Pan_SuiviFacture.Controls.Add(Me.Txt_NumDemFacturation)
        Me.Pan_SuiviFacture.Controls.Add(Me.Txt_OrigineCreation)
        Me.Pan_SuiviFacture.Controls.Add(Me.Txt_NumOrdre)
        Me.Pan_SuiviFacture.Controls.Add(Me.Txt_LotPaiement)
        Me.Pan_SuiviFacture.Controls.Add(Me.Txt_TotalHT)
        Me.Pan_SuiviFacture.Controls.Add(Me.Txt_Commande)
        Me.Pan_SuiviFacture.Controls.Add(Me.DtPick_DtTitre)
        Me.Pan_SuiviFacture.Controls.Add(Me.Txt_TotalPayeTTC)
        Me.Pan_SuiviFacture.Controls.Add(Me.DtPick_DtAnnulation)
        Me.Pan_SuiviFacture.Controls.Add(Me.DtPick_DtMiseEnFact)
        Me.Pan_SuiviFacture.Controls.Add(Me.Txt_ResteAPayerTTC)
        Me.Pan_SuiviFacture.Controls.Add(Me.DtPick_Creation)
        Me.Pan_SuiviFacture.Controls.Add(Me.DtPick_DtLimitePaiement)
        Me.Pan_SuiviFacture.Controls.Add(Me.Txt_NumTitre)
        Me.Pan_SuiviFacture.Controls.Add(Me.Txt_MotifAnnulation)
        Me.Pan_SuiviFacture.Controls.Add(Me.Txt_UserAnnulation)
        Me.Pan_SuiviFacture.Location = New System.Drawing.Point(15, 17)
        Me.Pan_SuiviFacture.Name = "Pan_SuiviFacture"
        Me.Pan_SuiviFacture.PanelBackStyle = ComponentFactory.Krypton.Toolkit.PaletteBackStyle.PanelAlternate
        Me.Pan_SuiviFacture.Size = New System.Drawing.Size(588, 244)
        Me.Pan_SuiviFacture.TabIndex = 0
        '
        'DtPick_DtPrel
        '
        Me.DtPick_DtPrel.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
        Me.DtPick_DtPrel.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindFacture, "DemandeFacturationDateReglement", True))
        Me.DtPick_DtPrel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DtPick_DtPrel.LabelText = "prél. le"
        Me.DtPick_DtPrel.Location = New System.Drawing.Point(452, 128)
        Me.DtPick_DtPrel.MaxDate = New Date(9998, 12, 31, 0, 0, 0, 0)
        Me.DtPick_DtPrel.MinDate = New Date(1753, 1, 1, 0, 0, 0, 0)
        Me.DtPick_DtPrel.Name = "DtPick_DtPrel"
        Me.DtPick_DtPrel.ReadOnly = True
        Me.DtPick_DtPrel.Size = New System.Drawing.Size(128, 18)
        Me.DtPick_DtPrel.TabIndex = 49
        '
        'txtTypeRelance
        '
        Me.txtTypeRelance.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
        Me.txtTypeRelance.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindFacture, "LibelleNiveauRelanceCompta", True))
        Me.txtTypeRelance.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTypeRelance.LabelText = "Type rel."
        Me.txtTypeRelance.Location = New System.Drawing.Point(228, 151)
        Me.txtTypeRelance.MaxLength = 32767
        Me.txtTypeRelance.Name = "txtTypeRelance"
        Me.txtTypeRelance.ReadOnly = True
        Me.txtTypeRelance.Size = New System.Drawing.Size(151, 19)
        Me.txtTypeRelance.TabIndex = 48
        Me.txtTypeRelance.TextBackColor = System.Drawing.Color.Empty
        '
        'txtDtDernRelance
        '
        Me.txtDtDernRelance.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
        Me.txtDtDernRelance.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindFacture, "DateDerniereRelanceCompta", True))
        Me.txtDtDernRelance.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDtDernRelance.LabelText = "Dern. relance compta. le"
        Me.txtDtDernRelance.Location = New System.Drawing.Point(9, 152)
        Me.txtDtDernRelance.MaxDate = New Date(9998, 12, 31, 0, 0, 0, 0)
        Me.txtDtDernRelance.MinDate = New Date(1753, 1, 1, 0, 0, 0, 0)
        Me.txtDtDernRelance.Name = "txtDtDernRelance"
        Me.txtDtDernRelance.ReadOnly = True
        Me.txtDtDernRelance.Size = New System.Drawing.Size(213, 18)
        Me.txtDtDernRelance.TabIndex = 47
        '
        'txtDtRejetPrel
        '
        Me.txtDtRejetPrel.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
        Me.txtDtRejetPrel.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindFacture, "DateIncidentPaiement", True))
        Me.txtDtRejetPrel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDtRejetPrel.LabelText = "Incident paiement le"
        Me.txtDtRejetPrel.Location = New System.Drawing.Point(380, 151)
        Me.txtDtRejetPrel.MaxDate = New Date(9998, 12, 31, 0, 0, 0, 0)
        Me.txtDtRejetPrel.MinDate = New Date(1753, 1, 1, 0, 0, 0, 0)
        Me.txtDtRejetPrel.Name = "txtDtRejetPrel"
        Me.txtDtRejetPrel.ReadOnly = True
        Me.txtDtRejetPrel.Size = New System.Drawing.Size(200, 18)
        Me.txtDtRejetPrel.TabIndex = 46
        '
        'DtPick_Valeur
        '
        Me.DtPick_Valeur.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
        Me.DtPick_Valeur.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindFacture, "DateValeur", True))
        Me.DtPick_Valeur.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DtPick_Valeur.LabelText = "Date de valeur"
        Me.DtPick_Valeur.Location = New System.Drawing.Point(8, 27)
        Me.DtPick_Valeur.MaxDate = New Date(9998, 12, 31, 0, 0, 0, 0)
        Me.DtPick_Valeur.MinDate = New Date(1753, 1, 1, 0, 0, 0, 0)
        Me.DtPick_Valeur.Name = "DtPick_Valeur"
        Me.DtPick_Valeur.Size = New System.Drawing.Size(167, 18)
        Me.DtPick_Valeur.TabIndex = 2
        '
        'txtCotisation
        '
        Me.txtCotisation.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
        Me.txtCotisation.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindFacture, "CodeComplementCotisation", True))
        Me.txtCotisation.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCotisation.LabelText = "Cotisation n°"
        Me.txtCotisation.Location = New System.Drawing.Point(305, 51)
        Me.txtCotisation.MaxLength = 32767
        Me.txtCotisation.Name = "txtCotisation"
        Me.txtCotisation.ReadOnly = True
        Me.txtCotisation.Size = New System.Drawing.Size(176, 19)
        Me.txtCotisation.TabIndex = 45
        Me.txtCotisation.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtCotisation.TextBackColor = System.Drawing.Color.Empty
        '
        'Pan_Editions
        '
        Me.Pan_Editions.Controls.Add(Me.btnImprDetailTitre)
        Me.Pan_Editions.Controls.Add(Me.Lbl_TitGridEditions)
        Me.Pan_Editions.Controls.Add(Me.Btn_PrintAnomalieCheque)
        Me.Pan_Editions.Controls.Add(Me.dGrid_Editions)
        Me.Pan_Editions.Controls.Add(Me.Btn_PrintRelance)
        Me.Pan_Editions.Controls.Add(Me.Btn_Reedition)
        Me.Pan_Editions.Controls.Add(Me.Btn_Supprimer)
        Me.Pan_Editions.Location = New System.Drawing.Point(15, 6)
        Me.Pan_Editions.Name = "Pan_Editions"
        Me.Pan_Editions.PanelBackStyle = ComponentFactory.Krypton.Toolkit.PaletteBackStyle.PanelAlternate
        Me.Pan_Editions.Size = New System.Drawing.Size(588, 244)
        Me.Pan_Editions.TabIndex = 17
        '
        'btnImprDetailTitre
        '
        Me.btnImprDetailTitre.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnImprDetailTitre.Enabled = False
        Me.btnImprDetailTitre.Location = New System.Drawing.Point(367, 211)
        Me.btnImprDetailTitre.Name = "btnImprDetailTitre"
        Me.btnImprDetailTitre.Size = New System.Drawing.Size(109, 29)
        Me.btnImprDetailTitre.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.btnImprDetailTitre.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.btnImprDetailTitre.TabIndex = 13
        Me.btnImprDetailTitre.Values.Image = CType(resources.GetObject("btnImprDetailTitre.Values.Image"), System.Drawing.Image)
        Me.btnImprDetailTitre.Values.Text = "Impr. détail titre"
        '
        'Lbl_TitGridEditions
        '
        Me.Lbl_TitGridEditions.Location = New System.Drawing.Point(3, 3)
        Me.Lbl_TitGridEditions.Name = "Lbl_TitGridEditions"
        Me.Lbl_TitGridEditions.Size = New System.Drawing.Size(273, 16)
        Me.Lbl_TitGridEditions.TabIndex = 5
        Me.Lbl_TitGridEditions.Values.Text = "Liste des éditions rattachées à cette facture (Nb: {0})"
        '
        'Pan_SuiviPaiement
        '
        Me.Pan_SuiviPaiement.Controls.Add(Me.SubPan_Paiements)
        Me.Pan_SuiviPaiement.Controls.Add(Me.ucMajPaiement)
        Me.Pan_SuiviPaiement.Location = New System.Drawing.Point(15, 6)
        Me.Pan_SuiviPaiement.Name = "Pan_SuiviPaiement"
        Me.Pan_SuiviPaiement.PanelBackStyle = ComponentFactory.Krypton.Toolkit.PaletteBackStyle.PanelAlternate
        Me.Pan_SuiviPaiement.Size = New System.Drawing.Size(588, 244)
        Me.Pan_SuiviPaiement.TabIndex = 16
        '
        'SubPan_Paiements
        '
        Me.SubPan_Paiements.Controls.Add(Me.Lbl_TitGridPaiements)
        Me.SubPan_Paiements.Controls.Add(Me.dGrid_Paiements)
        Me.SubPan_Paiements.Dock = System.Windows.Forms.DockStyle.Top
        Me.SubPan_Paiements.Location = New System.Drawing.Point(0, 0)
        Me.SubPan_Paiements.Name = "SubPan_Paiements"
        Me.SubPan_Paiements.PanelBackStyle = ComponentFactory.Krypton.Toolkit.PaletteBackStyle.PanelAlternate
        Me.SubPan_Paiements.Size = New System.Drawing.Size(588, 139)
        Me.SubPan_Paiements.TabIndex = 3
        '
        'Lbl_TitGridPaiements
        '
        Me.Lbl_TitGridPaiements.Location = New System.Drawing.Point(3, 3)
        Me.Lbl_TitGridPaiements.Name = "Lbl_TitGridPaiements"
        Me.Lbl_TitGridPaiements.Size = New System.Drawing.Size(208, 16)
        Me.Lbl_TitGridPaiements.TabIndex = 6
        Me.Lbl_TitGridPaiements.Values.Text = "Liste des paiements effectués (Nb : {0})"
        '
        'dGrid_Paiements
        '
        Me.dGrid_Paiements.AllowUserToAddRows = False
        Me.dGrid_Paiements.AllowUserToDeleteRows = False
        Me.dGrid_Paiements.AllowUserToResizeColumns = False
        Me.dGrid_Paiements.AllowUserToResizeRows = False
        DataGridViewCellStyle15.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle15.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(198, Byte), Integer))
        DataGridViewCellStyle15.SelectionForeColor = System.Drawing.Color.White
        Me.dGrid_Paiements.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle15
        Me.dGrid_Paiements.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dGrid_Paiements.AutoGenerateColumns = False
        Me.dGrid_Paiements.CausesValidation = False
        Me.dGrid_Paiements.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_DtPaiement, Me.Col_MontantPaye, Me.Col_DtValidation, Me.Col_LibTypeValidation, Me.Col_LibBordereau, Me.Col_LibTypePaiement, Me.Col_Detail})
        Me.dGrid_Paiements.DataSource = Me.dBindPaiements
        Me.dGrid_Paiements.DisableContextMenu = False
        Me.dGrid_Paiements.DisableTopLeftMenu = False
        Me.dGrid_Paiements.Location = New System.Drawing.Point(9, 22)
        Me.dGrid_Paiements.Name = "dGrid_Paiements"
        Me.dGrid_Paiements.ReadOnly = True
        Me.dGrid_Paiements.RowHeadersWidth = 20
        Me.dGrid_Paiements.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dGrid_Paiements.Size = New System.Drawing.Size(575, 114)
        Me.dGrid_Paiements.TabIndex = 0
        Me.dGrid_Paiements.VirtualMode = True
        '
        'Pan_DetailArticles
        '
        Me.Pan_DetailArticles.Controls.Add(Me.Pan_ArticlesNonModifiables)
        Me.Pan_DetailArticles.Controls.Add(Me.SubPan_Articles)
        Me.Pan_DetailArticles.Location = New System.Drawing.Point(15, 17)
        Me.Pan_DetailArticles.Name = "Pan_DetailArticles"
        Me.Pan_DetailArticles.PanelBackStyle = ComponentFactory.Krypton.Toolkit.PaletteBackStyle.PanelAlternate
        Me.Pan_DetailArticles.Size = New System.Drawing.Size(588, 244)
        Me.Pan_DetailArticles.TabIndex = 16
        '
        'SubPan_Articles
        '
        Me.SubPan_Articles.Controls.Add(Me.Lbl_TitGridArticles)
        Me.SubPan_Articles.Controls.Add(Me.dGrid_Articles)
        Me.SubPan_Articles.Dock = System.Windows.Forms.DockStyle.Top
        Me.SubPan_Articles.Location = New System.Drawing.Point(0, 0)
        Me.SubPan_Articles.Name = "SubPan_Articles"
        Me.SubPan_Articles.PanelBackStyle = ComponentFactory.Krypton.Toolkit.PaletteBackStyle.PanelAlternate
        Me.SubPan_Articles.Size = New System.Drawing.Size(588, 200)
        Me.SubPan_Articles.TabIndex = 3
        '
        'Lbl_TitGridArticles
        '
        Me.Lbl_TitGridArticles.Location = New System.Drawing.Point(3, 3)
        Me.Lbl_TitGridArticles.Name = "Lbl_TitGridArticles"
        Me.Lbl_TitGridArticles.Size = New System.Drawing.Size(183, 16)
        Me.Lbl_TitGridArticles.TabIndex = 1
        Me.Lbl_TitGridArticles.Values.Text = "Liste des articles facturés (Nb: {0})"
        '
        'Pan_Destinataire
        '
        Me.Pan_Destinataire.Controls.Add(Me.txtCommune)
        Me.Pan_Destinataire.Controls.Add(Me.txtCodePostal)
        Me.Pan_Destinataire.Controls.Add(Me.txtDistributionSpeciale)
        Me.Pan_Destinataire.Controls.Add(Me.txtPays)
        Me.Pan_Destinataire.Controls.Add(Me.txtAdressePrincipale)
        Me.Pan_Destinataire.Controls.Add(Me.txtComplementAdresse)
        Me.Pan_Destinataire.Controls.Add(Me.txtDestinataire2)
        Me.Pan_Destinataire.Controls.Add(Me.txtDestinataire1)
        Me.Pan_Destinataire.Controls.Add(Me.ctlDetenteur)
        Me.Pan_Destinataire.Controls.Add(Me.Btn_RechargerAdresse)
        Me.Pan_Destinataire.Controls.Add(Me.Lbl_Tiers)
        Me.Pan_Destinataire.Controls.Add(Me.uTiers_NumTiers)
        Me.Pan_Destinataire.Location = New System.Drawing.Point(15, 17)
        Me.Pan_Destinataire.Name = "Pan_Destinataire"
        Me.Pan_Destinataire.PanelBackStyle = ComponentFactory.Krypton.Toolkit.PaletteBackStyle.PanelAlternate
        Me.Pan_Destinataire.Size = New System.Drawing.Size(588, 244)
        Me.Pan_Destinataire.TabIndex = 16
        '
        'txtCommune
        '
        Me.txtCommune.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCommune.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
        Me.txtCommune.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindFacture, "Commune", True))
        Me.txtCommune.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCommune.LabelText = "Commune"
        Me.txtCommune.Location = New System.Drawing.Point(155, 167)
        Me.txtCommune.MaxLength = 100
        Me.txtCommune.Name = "txtCommune"
        Me.txtCommune.Size = New System.Drawing.Size(427, 19)
        Me.txtCommune.TabIndex = 34
        Me.txtCommune.TextBackColor = System.Drawing.Color.Empty
        '
        'txtCodePostal
        '
        Me.txtCodePostal.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
        Me.txtCodePostal.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindFacture, "CodePostal", True))
        Me.txtCodePostal.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCodePostal.LabelText = "Code postal"
        Me.txtCodePostal.Location = New System.Drawing.Point(14, 167)
        Me.txtCodePostal.MaxLength = 10
        Me.txtCodePostal.Name = "txtCodePostal"
        Me.txtCodePostal.Size = New System.Drawing.Size(135, 19)
        Me.txtCodePostal.TabIndex = 33
        Me.txtCodePostal.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtCodePostal.TextBackColor = System.Drawing.Color.Empty
        '
        'txtDistributionSpeciale
        '
        Me.txtDistributionSpeciale.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDistributionSpeciale.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
        Me.txtDistributionSpeciale.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindFacture, "DistributionSpeciale", True))
        Me.txtDistributionSpeciale.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDistributionSpeciale.LabelText = "Distrib. spéciale"
        Me.txtDistributionSpeciale.Location = New System.Drawing.Point(14, 145)
        Me.txtDistributionSpeciale.MaxLength = 38
        Me.txtDistributionSpeciale.Name = "txtDistributionSpeciale"
        Me.txtDistributionSpeciale.Size = New System.Drawing.Size(568, 19)
        Me.txtDistributionSpeciale.TabIndex = 32
        Me.txtDistributionSpeciale.TextBackColor = System.Drawing.Color.Empty
        '
        'txtPays
        '
        Me.txtPays.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPays.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
        Me.txtPays.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindFacture, "Pays", True))
        Me.txtPays.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPays.LabelText = "Pays"
        Me.txtPays.Location = New System.Drawing.Point(14, 189)
        Me.txtPays.MaxLength = 100
        Me.txtPays.Name = "txtPays"
        Me.txtPays.Size = New System.Drawing.Size(568, 19)
        Me.txtPays.TabIndex = 31
        Me.txtPays.TextBackColor = System.Drawing.Color.Empty
        '
        'txtAdressePrincipale
        '
        Me.txtAdressePrincipale.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtAdressePrincipale.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
        Me.txtAdressePrincipale.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindFacture, "AdresseVoie", True))
        Me.txtAdressePrincipale.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAdressePrincipale.LabelText = "Adresse princ."
        Me.txtAdressePrincipale.Location = New System.Drawing.Point(21, 123)
        Me.txtAdressePrincipale.MaxLength = 100
        Me.txtAdressePrincipale.Name = "txtAdressePrincipale"
        Me.txtAdressePrincipale.Size = New System.Drawing.Size(561, 19)
        Me.txtAdressePrincipale.TabIndex = 30
        Me.txtAdressePrincipale.TextBackColor = System.Drawing.Color.Empty
        '
        'txtComplementAdresse
        '
        Me.txtComplementAdresse.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtComplementAdresse.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
        Me.txtComplementAdresse.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindFacture, "ComplementAdresse", True))
        Me.txtComplementAdresse.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtComplementAdresse.LabelText = "Compl. Adresse"
        Me.txtComplementAdresse.Location = New System.Drawing.Point(14, 101)
        Me.txtComplementAdresse.MaxLength = 38
        Me.txtComplementAdresse.Name = "txtComplementAdresse"
        Me.txtComplementAdresse.Size = New System.Drawing.Size(568, 19)
        Me.txtComplementAdresse.TabIndex = 29
        Me.txtComplementAdresse.TextBackColor = System.Drawing.Color.Empty
        '
        'txtDestinataire2
        '
        Me.txtDestinataire2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDestinataire2.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
        Me.txtDestinataire2.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindFacture, "Destinataire2", True))
        Me.txtDestinataire2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDestinataire2.LabelText = "Dénomination 2"
        Me.txtDestinataire2.Location = New System.Drawing.Point(14, 79)
        Me.txtDestinataire2.MaxLength = 38
        Me.txtDestinataire2.Name = "txtDestinataire2"
        Me.txtDestinataire2.Size = New System.Drawing.Size(568, 19)
        Me.txtDestinataire2.TabIndex = 28
        Me.txtDestinataire2.TextBackColor = System.Drawing.Color.Empty
        '
        'txtDestinataire1
        '
        Me.txtDestinataire1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDestinataire1.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
        Me.txtDestinataire1.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindFacture, "Destinataire1", True))
        Me.txtDestinataire1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDestinataire1.LabelText = "Dénomination 1"
        Me.txtDestinataire1.Location = New System.Drawing.Point(14, 57)
        Me.txtDestinataire1.MaxLength = 38
        Me.txtDestinataire1.Name = "txtDestinataire1"
        Me.txtDestinataire1.Size = New System.Drawing.Size(568, 19)
        Me.txtDestinataire1.TabIndex = 27
        Me.txtDestinataire1.TextBackColor = System.Drawing.Color.Empty
        '
        'ctlDetenteur
        '
        Me.ctlDetenteur.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ctlDetenteur.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
        Me.ctlDetenteur.BaseTiers = Nothing
        Me.ctlDetenteur.DataBindings.Add(New System.Windows.Forms.Binding("SelectedTiers", Me.dBindFacture, "Tiers", True))
        Me.ctlDetenteur.DisplayMode = Lordaren.Winforms.Krypton.Controls.CtlDetenteurDisplayMode.Complet
        Me.ctlDetenteur.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlDetenteur.ListeEnabled = False
        Me.ctlDetenteur.Location = New System.Drawing.Point(14, 32)
        Me.ctlDetenteur.Name = "ctlDetenteur"
        Me.ctlDetenteur.SelectedNumeroTiers = Nothing
        Me.ctlDetenteur.SelectedTiers = Nothing
        Me.ctlDetenteur.Size = New System.Drawing.Size(568, 21)
        Me.ctlDetenteur.TabIndex = 13
        Me.ctlDetenteur.Titre = "Détenteur              "
        '
        'tabPanels
        '
        Me.tabPanels.Controls.Add(Me.TabPage1)
        Me.tabPanels.Controls.Add(Me.TabPage2)
        Me.tabPanels.Controls.Add(Me.TabPage3)
        Me.tabPanels.Controls.Add(Me.TabPage4)
        Me.tabPanels.Controls.Add(Me.TabPage5)
        Me.tabPanels.Controls.Add(Me.TabPage6)
        Me.tabPanels.Location = New System.Drawing.Point(2, 566)
        Me.tabPanels.Name = "tabPanels"
        Me.tabPanels.SelectedIndex = 0
        Me.tabPanels.Size = New System.Drawing.Size(659, 302)
        Me.tabPanels.TabIndex = 18
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Pan_SuiviFacture)
        Me.TabPage1.Location = New System.Drawing.Point(4, 23)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(651, 275)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Général"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Pan_Destinataire)
        Me.TabPage2.Location = New System.Drawing.Point(4, 23)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(651, 275)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Tiers"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Pan_DetailArticles)
        Me.TabPage3.Location = New System.Drawing.Point(4, 23)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(651, 275)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Article"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.Pan_Editions)
        Me.TabPage4.Location = New System.Drawing.Point(4, 23)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(651, 275)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Editions"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.Pan_SuiviPaiement)
        Me.TabPage5.Location = New System.Drawing.Point(4, 23)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage5.Size = New System.Drawing.Size(651, 275)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "Paiements"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.Pan_Diminutions)
        Me.TabPage6.Location = New System.Drawing.Point(4, 23)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage6.Size = New System.Drawing.Size(651, 275)
        Me.TabPage6.TabIndex = 5
        Me.TabPage6.Text = "Diminutions"
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'Pan_Diminutions
        '
        Me.Pan_Diminutions.Controls.Add(Me.Lbl_TitGridDiminutions)
        Me.Pan_Diminutions.Controls.Add(Me.KryptonButton1)
        Me.Pan_Diminutions.Controls.Add(Me.dGrid_Diminutions)
        Me.Pan_Diminutions.Controls.Add(Me.KryptonButton2)
        Me.Pan_Diminutions.Controls.Add(Me.KryptonButton3)
        Me.Pan_Diminutions.Controls.Add(Me.KryptonButton4)
        Me.Pan_Diminutions.Location = New System.Drawing.Point(31, 15)
        Me.Pan_Diminutions.Name = "Pan_Diminutions"
        Me.Pan_Diminutions.PanelBackStyle = ComponentFactory.Krypton.Toolkit.PaletteBackStyle.PanelAlternate
        Me.Pan_Diminutions.Size = New System.Drawing.Size(588, 244)
        Me.Pan_Diminutions.TabIndex = 18
        '
        'Lbl_TitGridDiminutions
        '
        Me.Lbl_TitGridDiminutions.Location = New System.Drawing.Point(3, 3)
        Me.Lbl_TitGridDiminutions.Name = "Lbl_TitGridDiminutions"
        Me.Lbl_TitGridDiminutions.Size = New System.Drawing.Size(350, 16)
        Me.Lbl_TitGridDiminutions.TabIndex = 5
        Me.Lbl_TitGridDiminutions.Values.Text = "Liste des diminutions de recettes rattachées à cette facture (Nb: {0})"
        '
        'KryptonButton1
        '
        Me.KryptonButton1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.KryptonButton1.Location = New System.Drawing.Point(7, 211)
        Me.KryptonButton1.Name = "KryptonButton1"
        Me.KryptonButton1.Size = New System.Drawing.Size(162, 29)
        Me.KryptonButton1.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.KryptonButton1.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.KryptonButton1.TabIndex = 2
        Me.KryptonButton1.Values.Image = CType(resources.GetObject("KryptonButton1.Values.Image"), System.Drawing.Image)
        Me.KryptonButton1.Values.Text = "Imp. lettre d'ano. chèque"
        Me.KryptonButton1.Visible = False
        '
        'dGrid_Diminutions
        '
        Me.dGrid_Diminutions.AllowUserToAddRows = False
        Me.dGrid_Diminutions.AllowUserToDeleteRows = False
        Me.dGrid_Diminutions.AllowUserToResizeRows = False
        DataGridViewCellStyle16.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle16.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(198, Byte), Integer))
        DataGridViewCellStyle16.SelectionForeColor = System.Drawing.Color.White
        Me.dGrid_Diminutions.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle16
        Me.dGrid_Diminutions.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dGrid_Diminutions.AutoGenerateColumns = False
        Me.dGrid_Diminutions.CausesValidation = False
        Me.dGrid_Diminutions.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.LibelleTotalHT, Me.LibelleTotalTva, Me.LibelleTotalTtc, Me.NombreUbe, Me.EspeceCVO, Me.Commentaire})
        Me.dGrid_Diminutions.DataSource = Me.dBindDiminutions
        Me.dGrid_Diminutions.DisableContextMenu = False
        Me.dGrid_Diminutions.DisableTopLeftMenu = False
        Me.dGrid_Diminutions.Location = New System.Drawing.Point(7, 22)
        Me.dGrid_Diminutions.Name = "dGrid_Diminutions"
        Me.dGrid_Diminutions.ReadOnly = True
        Me.dGrid_Diminutions.RowHeadersWidth = 20
        Me.dGrid_Diminutions.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dGrid_Diminutions.Size = New System.Drawing.Size(575, 180)
        Me.dGrid_Diminutions.TabIndex = 0
        '
        'LibelleTotalHT
        '
        Me.LibelleTotalHT.DataPropertyName = "LibelleTotalHT"
        DataGridViewCellStyle17.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.LibelleTotalHT.DefaultCellStyle = DataGridViewCellStyle17
        Me.LibelleTotalHT.HeaderText = "H.T"
        Me.LibelleTotalHT.Name = "LibelleTotalHT"
        Me.LibelleTotalHT.ReadOnly = True
        Me.LibelleTotalHT.Width = 70
        '
        'LibelleTotalTva
        '
        Me.LibelleTotalTva.DataPropertyName = "LibelleTotalTva"
        DataGridViewCellStyle18.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.LibelleTotalTva.DefaultCellStyle = DataGridViewCellStyle18
        Me.LibelleTotalTva.HeaderText = "T.V.A"
        Me.LibelleTotalTva.Name = "LibelleTotalTva"
        Me.LibelleTotalTva.ReadOnly = True
        Me.LibelleTotalTva.Width = 70
        '
        'LibelleTotalTtc
        '
        Me.LibelleTotalTtc.DataPropertyName = "LibelleTotalTtc"
        DataGridViewCellStyle19.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.LibelleTotalTtc.DefaultCellStyle = DataGridViewCellStyle19
        Me.LibelleTotalTtc.HeaderText = "T.T.C"
        Me.LibelleTotalTtc.Name = "LibelleTotalTtc"
        Me.LibelleTotalTtc.ReadOnly = True
        Me.LibelleTotalTtc.Width = 70
        '
        'NombreUbe
        '
        Me.NombreUbe.DataPropertyName = "NombreUbe"
        DataGridViewCellStyle20.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.NombreUbe.DefaultCellStyle = DataGridViewCellStyle20
        Me.NombreUbe.HeaderText = "UBE"
        Me.NombreUbe.Name = "NombreUbe"
        Me.NombreUbe.ReadOnly = True
        Me.NombreUbe.Width = 70
        '
        'EspeceCVO
        '
        Me.EspeceCVO.DataPropertyName = "EspeceCVO"
        DataGridViewCellStyle21.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.EspeceCVO.DefaultCellStyle = DataGridViewCellStyle21
        Me.EspeceCVO.HeaderText = "Espece (C.V.O)"
        Me.EspeceCVO.Name = "EspeceCVO"
        Me.EspeceCVO.ReadOnly = True
        '
        'Commentaire
        '
        Me.Commentaire.DataPropertyName = "Commentaire"
        Me.Commentaire.HeaderText = "Commentaire"
        Me.Commentaire.Name = "Commentaire"
        Me.Commentaire.ReadOnly = True
        Me.Commentaire.Width = 200
        '
        'dBindDiminutions
        '
        Me.dBindDiminutions.AllowNew = False
        Me.dBindDiminutions.DataMember = "Diminutions"
        Me.dBindDiminutions.DataSource = Me.dBindFacture
        '
        'KryptonButton2
        '
        Me.KryptonButton2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.KryptonButton2.Location = New System.Drawing.Point(175, 211)
        Me.KryptonButton2.Name = "KryptonButton2"
        Me.KryptonButton2.Size = New System.Drawing.Size(122, 29)
        Me.KryptonButton2.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.KryptonButton2.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.KryptonButton2.TabIndex = 3
        Me.KryptonButton2.Values.Image = CType(resources.GetObject("KryptonButton2.Values.Image"), System.Drawing.Image)
        Me.KryptonButton2.Values.Text = "Editer une relance"
        Me.KryptonButton2.Visible = False
        '
        'KryptonButton3
        '
        Me.KryptonButton3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.KryptonButton3.Enabled = False
        Me.KryptonButton3.Location = New System.Drawing.Point(303, 211)
        Me.KryptonButton3.Name = "KryptonButton3"
        Me.KryptonButton3.Size = New System.Drawing.Size(136, 29)
        Me.KryptonButton3.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.KryptonButton3.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.KryptonButton3.TabIndex = 1
        Me.KryptonButton3.Values.Image = CType(resources.GetObject("KryptonButton3.Values.Image"), System.Drawing.Image)
        Me.KryptonButton3.Values.Text = "Réimprimer l'édition"
        Me.KryptonButton3.Visible = False
        '
        'KryptonButton4
        '
        Me.KryptonButton4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.KryptonButton4.Enabled = False
        Me.KryptonButton4.Location = New System.Drawing.Point(445, 211)
        Me.KryptonButton4.Name = "KryptonButton4"
        Me.KryptonButton4.Size = New System.Drawing.Size(137, 29)
        Me.KryptonButton4.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.KryptonButton4.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.KryptonButton4.TabIndex = 4
        Me.KryptonButton4.Values.Image = CType(resources.GetObject("KryptonButton4.Values.Image"), System.Drawing.Image)
        Me.KryptonButton4.Values.Text = "Supprimer l'édition"
        Me.KryptonButton4.Visible = False
        '
        'ucMajPaiement
        '
        Me.ucMajPaiement.Annule = False
        Me.ucMajPaiement.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
        Me.ucMajPaiement.CodeFacture = 0
        Me.ucMajPaiement.DataBindings.Add(New System.Windows.Forms.Binding("Annule", Me.dBindFacture, "Annule", True, System.Windows.Forms.DataSourceUpdateMode.Never))
        Me.ucMajPaiement.DataBindings.Add(New System.Windows.Forms.Binding("CodeFacture", Me.dBindFacture, "IdFacture", True, System.Windows.Forms.DataSourceUpdateMode.Never))
        Me.ucMajPaiement.DataBindings.Add(New System.Windows.Forms.Binding("Organisme", Me.dBindFacture, "Organisme", True, System.Windows.Forms.DataSourceUpdateMode.Never))
        Me.ucMajPaiement.DataBindings.Add(New System.Windows.Forms.Binding("ResteAPayer", Me.dBindFacture, "RestePayer", True, System.Windows.Forms.DataSourceUpdateMode.Never))
        Me.ucMajPaiement.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ucMajPaiement.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ucMajPaiement.Location = New System.Drawing.Point(0, 145)
        Me.ucMajPaiement.MaximumSize = New System.Drawing.Size(1000, 99)
        Me.ucMajPaiement.MinimumSize = New System.Drawing.Size(514, 99)
        Me.ucMajPaiement.Name = "ucMajPaiement"
        Me.ucMajPaiement.Organisme = Nothing
        Me.ucMajPaiement.ResteAPayer = New Decimal(0)
        Me.ucMajPaiement.Size = New System.Drawing.Size(588, 99)
        Me.ucMajPaiement.TabIndex = 2
        '
        'Col_DtPaiement
        '
        Me.Col_DtPaiement.DataPropertyName = "DatePaiement"
        DataGridViewCellStyle22.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle22.NullValue = Nothing
        Me.Col_DtPaiement.DefaultCellStyle = DataGridViewCellStyle22
        Me.Col_DtPaiement.FillWeight = 70.0!
        Me.Col_DtPaiement.HeaderText = "Date"
        Me.Col_DtPaiement.Name = "Col_DtPaiement"
        Me.Col_DtPaiement.ReadOnly = True
        Me.Col_DtPaiement.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_DtPaiement.ToolTipText = "Date de paiement"
        Me.Col_DtPaiement.Width = 70
        '
        'Col_MontantPaye
        '
        Me.Col_MontantPaye.DataPropertyName = "MontantPaye"
        DataGridViewCellStyle23.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle23.Format = "C2"
        DataGridViewCellStyle23.NullValue = Nothing
        Me.Col_MontantPaye.DefaultCellStyle = DataGridViewCellStyle23
        Me.Col_MontantPaye.FillWeight = 70.0!
        Me.Col_MontantPaye.HeaderText = "Montant"
        Me.Col_MontantPaye.Name = "Col_MontantPaye"
        Me.Col_MontantPaye.ReadOnly = True
        Me.Col_MontantPaye.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_MontantPaye.Width = 70
        '
        'Col_DtValidation
        '
        Me.Col_DtValidation.DataPropertyName = "DateValidation"
        DataGridViewCellStyle24.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Col_DtValidation.DefaultCellStyle = DataGridViewCellStyle24
        Me.Col_DtValidation.FillWeight = 73.0!
        Me.Col_DtValidation.HeaderText = "Dt. Valid."
        Me.Col_DtValidation.Name = "Col_DtValidation"
        Me.Col_DtValidation.ReadOnly = True
        Me.Col_DtValidation.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_DtValidation.ToolTipText = "Date de validation"
        Me.Col_DtValidation.Width = 73
        '
        'Col_LibTypeValidation
        '
        Me.Col_LibTypeValidation.DataPropertyName = "LibelleTypeValidation"
        DataGridViewCellStyle25.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.Col_LibTypeValidation.DefaultCellStyle = DataGridViewCellStyle25
        Me.Col_LibTypeValidation.HeaderText = "Validé par"
        Me.Col_LibTypeValidation.Name = "Col_LibTypeValidation"
        Me.Col_LibTypeValidation.ReadOnly = True
        Me.Col_LibTypeValidation.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        '
        'Col_LibBordereau
        '
        Me.Col_LibBordereau.DataPropertyName = "LibelleBordereau"
        DataGridViewCellStyle26.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Col_LibBordereau.DefaultCellStyle = DataGridViewCellStyle26
        Me.Col_LibBordereau.FillWeight = 80.0!
        Me.Col_LibBordereau.HeaderText = "Bordereau"
        Me.Col_LibBordereau.Name = "Col_LibBordereau"
        Me.Col_LibBordereau.ReadOnly = True
        Me.Col_LibBordereau.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_LibBordereau.Width = 80
        '
        'Col_LibTypePaiement
        '
        Me.Col_LibTypePaiement.DataPropertyName = "LibelleTypePaiement"
        DataGridViewCellStyle27.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Col_LibTypePaiement.DefaultCellStyle = DataGridViewCellStyle27
        Me.Col_LibTypePaiement.HeaderText = "Payé par"
        Me.Col_LibTypePaiement.Name = "Col_LibTypePaiement"
        Me.Col_LibTypePaiement.ReadOnly = True
        Me.Col_LibTypePaiement.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        '
        'Col_Detail
        '
        Me.Col_Detail.DataPropertyName = "Detail"
        DataGridViewCellStyle28.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.Col_Detail.DefaultCellStyle = DataGridViewCellStyle28
        Me.Col_Detail.FillWeight = 120.0!
        Me.Col_Detail.HeaderText = "Détail paiement"
        Me.Col_Detail.Name = "Col_Detail"
        Me.Col_Detail.ReadOnly = True
        Me.Col_Detail.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_Detail.Width = 120
        '
        'MajFacture
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BanniereImage = CType(resources.GetObject("$this.BanniereImage"), System.Drawing.Image)
        Me.BanniereTexte = "Cet écran vous permet de visualiser une facture. Vous pouvez également imprimer o" &
    "u réimprimer des documents rattachés à cette facture."
        Me.BanniereTitre = "Visualisation et mise à jour d'une facture (ID: {0})"
        Me.ClientSize = New System.Drawing.Size(775, 894)
        Me.ControlBox = False
        Me.Controls.Add(Me.tabPanels)
        Me.Controls.Add(Me.KryptonLabel1)
        Me.Controls.Add(Me.Pan_AvertModifInterdite)
        Me.Controls.Add(Me.Btn_Fermer)
        Me.Controls.Add(Me.HeadGrp_Main)
        Me.Controls.Add(Me.KryptonHeaderGroup2)
        Me.Controls.Add(Me.KryptonHeaderGroup1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MajFacture"
        Me.ShowBanniere = True
        Me.ShowSizeGrip = False
        Me.ShowStatusStrip = True
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "Visualisation et mise à jour d'une facture"
        Me.Controls.SetChildIndex(Me.KryptonHeaderGroup1, 0)
        Me.Controls.SetChildIndex(Me.KryptonHeaderGroup2, 0)
        Me.Controls.SetChildIndex(Me.HeadGrp_Main, 0)
        Me.Controls.SetChildIndex(Me.Btn_Fermer, 0)
        Me.Controls.SetChildIndex(Me.Pan_AvertModifInterdite, 0)
        Me.Controls.SetChildIndex(Me.KryptonLabel1, 0)
        Me.Controls.SetChildIndex(Me.tabPanels, 0)
        CType(Me.dBindArticles, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dBindFacture, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dBindEditions, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dBindPaiements, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Txt_Prestation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Txt_TypeFacture, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Txt_Annee, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Txt_Organisme, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Txt_Observations, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Txt_NbArticles, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Txt_TotalTVA, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Txt_TotalTTC, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Txt_OrigineCreation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Txt_LotPaiement, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Txt_Commande, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DtPick_DtTitre, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DtPick_DtAnnulation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DtPick_DtMiseEnFact, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DtPick_Creation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DtPick_DtLimitePaiement, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Txt_MotifAnnulation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Txt_UserAnnulation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Txt_NumTitre, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Txt_ResteAPayerTTC, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Txt_TotalPayeTTC, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Txt_TotalHT, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Txt_NumOrdre, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Txt_NumDemFacturation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Txt_UserCreation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Txt_SectCL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.uTiers_NumTiers, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dGrid_Articles, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Pan_ArticlesNonModifiables.ResumeLayout(False)
        CType(Me.dGrid_Editions, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicBox_Avertissement, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.KryptonHeaderGroup1.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonHeaderGroup1.Panel.ResumeLayout(False)
        CType(Me.KryptonHeaderGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonHeaderGroup1.ResumeLayout(False)
        CType(Me.KryptonHeaderGroup2.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonHeaderGroup2.Panel.ResumeLayout(False)
        CType(Me.KryptonHeaderGroup2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonHeaderGroup2.ResumeLayout(False)
        CType(Me.Txt_StatutTxt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HeadGrp_Main.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HeadGrp_Main, System.ComponentModel.ISupportInitialize).EndInit()
        Me.HeadGrp_Main.ResumeLayout(False)
        CType(Me.Pan_AvertModifInterdite, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Pan_AvertModifInterdite.ResumeLayout(False)
        Me.Pan_AvertModifInterdite.PerformLayout()
        CType(Me.Pan_SuiviFacture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Pan_SuiviFacture.ResumeLayout(False)
        Me.Pan_SuiviFacture.PerformLayout()
        CType(Me.DtPick_DtPrel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtTypeRelance, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDtDernRelance, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDtRejetPrel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DtPick_Valeur, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtCotisation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pan_Editions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Pan_Editions.ResumeLayout(False)
        Me.Pan_Editions.PerformLayout()
        CType(Me.Pan_SuiviPaiement, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Pan_SuiviPaiement.ResumeLayout(False)
        CType(Me.SubPan_Paiements, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SubPan_Paiements.ResumeLayout(False)
        Me.SubPan_Paiements.PerformLayout()
        CType(Me.dGrid_Paiements, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pan_DetailArticles, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Pan_DetailArticles.ResumeLayout(False)
        CType(Me.SubPan_Articles, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SubPan_Articles.ResumeLayout(False)
        Me.SubPan_Articles.PerformLayout()
        CType(Me.Pan_Destinataire, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Pan_Destinataire.ResumeLayout(False)
        Me.Pan_Destinataire.PerformLayout()
        CType(Me.txtCommune, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtCodePostal, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDistributionSpeciale, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtPays, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtAdressePrincipale, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtComplementAdresse, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDestinataire2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDestinataire1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ctlDetenteur, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabPanels.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage6.ResumeLayout(False)
        CType(Me.Pan_Diminutions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Pan_Diminutions.ResumeLayout(False)
        Me.Pan_Diminutions.PerformLayout()
        CType(Me.dGrid_Diminutions, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dBindDiminutions, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ucMajPaiement, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
