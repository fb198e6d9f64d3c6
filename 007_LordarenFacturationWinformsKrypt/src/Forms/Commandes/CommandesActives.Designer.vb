Imports System.ComponentModel
Imports System.Windows.Forms
Imports GallaTor.Winforms.Krypton.Controls
Imports ComponentFactory.Krypton.Toolkit

Namespace Forms.Commandes
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public NotInheritable Class CommandesActives
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

    'Requise par le Concepteur Windows Form
    Private components As IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas avec l'éditeur de code.
    <DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New Container()
        Dim resources As ComponentResourceManager = New ComponentResourceManager(GetType(CommandesActives))
        Dim DataGridViewCellStyle1 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Txt_LibCategorie = New KryptonTextBox()
        Lbl_Categorie = New KryptonLabel()
        Txt_IdCategorie = New KryptonTextBox()
        Btn_Fermer = New KryptonButton()
        Btn_PrintListe = New KryptonButton()
        Combo_NewCde = New KryptonComboBox()
        dBindNewCde = New BindingSource(components)
        Lbl_TypeBon = New KryptonLabel()
        Btn_New = New KryptonButton()
        Btn_CreerLot = New KryptonButton()
        Btn_EditComFabr = New KryptonButton()
        Btn_EditAllRecu = New KryptonButton()
        Btn_SupprimerCde = New KryptonButton()
        dGrid_Commandes = New GallaTor.Winforms.Krypton.Controls.DataGridView()
        Col_Selected = New DataGridViewCheckBoxColumn()
        Col_NumCheptel = New DataGridViewTextBoxColumn()
        Col_Nom = New DataGridViewTextBoxColumn()
        Col_Commune = New DataGridViewTextBoxColumn()
        Col_LibelleAnnee = New DataGridViewTextBoxColumn()
        Col_LibelleNumeroCommande = New DataGridViewTextBoxColumn()
        Col_LibelleTypePrestation = New DataGridViewTextBoxColumn()
        Col_TotalTtc = New DataGridViewTextBoxColumn()
        Col_CommandeValidee = New DataGridViewCheckBoxColumn()
        Col_LibelleTypeFacture = New DataGridViewTextBoxColumn()
        Col_NbCarnets = New DataGridViewTextBoxColumn()
        Col_NbFeuillets = New DataGridViewTextBoxColumn()
        Col_LibelleAvecBouclesR97OC = New DataGridViewTextBoxColumn()
        Col_DateEditionRecu = New DataGridViewTextBoxColumn()
        Col_DateEditBcFabricant = New DataGridViewTextBoxColumn()
        dBindCommandes = New BindingSource(components)
        KryptonGroup1 = New KryptonGroup()
        ctlAnnee = New GallaTor.Winforms.Krypton.Controls.AnneeSelector()
        ctlOrganisme = New Lordaren.Winforms.Krypton.Controls.OrganismeSelector()
        KryptonLabel2 = New KryptonLabel()
        KryptonGroup2 = New KryptonGroup()
        KryptonLabel3 = New KryptonLabel()
        GroupBoxPanel1 = New GroupBoxPanel()
        ckBellemex = New KryptonCheckBox()
        btnFiltrer = New KryptonButton()
        cmbDepartement = New Lordaren.Winforms.Krypton.Controls.DepartementSelector()
        ckPrelevement = New KryptonCheckBox()
        ckFacture = New KryptonCheckBox()
        ckRecu = New KryptonCheckBox()
        MultiSel_Liste = New GallaTor.Winforms.Krypton.Controls.MultiSelect()
        KryptonLabel1 = New KryptonLabel()
        CType(Combo_NewCde, ISupportInitialize).BeginInit()
        CType(dBindNewCde, ISupportInitialize).BeginInit()
        CType(dGrid_Commandes, ISupportInitialize).BeginInit()
        CType(dBindCommandes, ISupportInitialize).BeginInit()
        CType(KryptonGroup1, ISupportInitialize).BeginInit()
        CType(KryptonGroup1.Panel, ISupportInitialize).BeginInit()
        KryptonGroup1.Panel.SuspendLayout()
        KryptonGroup1.SuspendLayout()
        CType(ctlAnnee, ISupportInitialize).BeginInit()
        CType(ctlOrganisme, ISupportInitialize).BeginInit()
        CType(KryptonGroup2, ISupportInitialize).BeginInit()
        CType(KryptonGroup2.Panel, ISupportInitialize).BeginInit()
        KryptonGroup2.Panel.SuspendLayout()
        KryptonGroup2.SuspendLayout()
        CType(GroupBoxPanel1, ISupportInitialize).BeginInit()
        CType(DirectCast(GroupBoxPanel1, KryptonGroupBox).Panel, ISupportInitialize).BeginInit()
        DirectCast(GroupBoxPanel1, KryptonGroupBox).Panel.SuspendLayout()
        GroupBoxPanel1.SuspendLayout()
        CType(cmbDepartement, ISupportInitialize).BeginInit()
        CType(MultiSel_Liste, ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' Txt_LibCategorie
        ' 
        Txt_LibCategorie.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        Txt_LibCategorie.Enabled = False
        Txt_LibCategorie.Location = New Point(424, 33)
        Txt_LibCategorie.Name = "Txt_LibCategorie"
        Txt_LibCategorie.ReadOnly = True
        Txt_LibCategorie.Size = New Size(314, 20)
        Txt_LibCategorie.TabIndex = 6
        Txt_LibCategorie.TabStop = False
        Txt_LibCategorie.TextAlign = HorizontalAlignment.Center
        ' 
        ' Lbl_Categorie
        ' 
        Lbl_Categorie.Location = New Point(301, 35)
        Lbl_Categorie.Name = "Lbl_Categorie"
        Lbl_Categorie.Size = New Size(59, 16)
        Lbl_Categorie.TabIndex = 4
        Lbl_Categorie.Values.Text = "Catégorie"
        ' 
        ' Txt_IdCategorie
        ' 
        Txt_IdCategorie.Enabled = False
        Txt_IdCategorie.Location = New Point(366, 33)
        Txt_IdCategorie.Name = "Txt_IdCategorie"
        Txt_IdCategorie.ReadOnly = True
        Txt_IdCategorie.Size = New Size(52, 20)
        Txt_IdCategorie.TabIndex = 5
        Txt_IdCategorie.TabStop = False
        Txt_IdCategorie.TextAlign = HorizontalAlignment.Center
        ' 
        ' Btn_Fermer
        ' 
        Btn_Fermer.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Btn_Fermer.Location = New Point(680, 497)
        Btn_Fermer.Name = "Btn_Fermer"
        Btn_Fermer.Size = New Size(70, 25)
        Btn_Fermer.TabIndex = 0
        Btn_Fermer.Values.Image = CType(resources.GetObject("Btn_Fermer.Values.Image"), Image)
        Btn_Fermer.Values.Text = "Fermer"
        ' 
        ' Btn_PrintListe
        ' 
        Btn_PrintListe.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Btn_PrintListe.Location = New Point(626, 377)
        Btn_PrintListe.Name = "Btn_PrintListe"
        Btn_PrintListe.Size = New Size(109, 25)
        Btn_PrintListe.TabIndex = 11
        Btn_PrintListe.Values.Image = CType(resources.GetObject("Btn_PrintListe.Values.Image"), Image)
        Btn_PrintListe.Values.Text = "Imprimer la liste"
        ' 
        ' Combo_NewCde
        ' 
        Combo_NewCde.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Combo_NewCde.DataSource = dBindNewCde
        Combo_NewCde.DisplayMember = "Titre"
        Combo_NewCde.DropDownStyle = ComboBoxStyle.DropDownList
        Combo_NewCde.DropDownWidth = 259
        Combo_NewCde.Location = New Point(435, 348)
        Combo_NewCde.Name = "Combo_NewCde"
        Combo_NewCde.Size = New Size(234, 18)
        Combo_NewCde.TabIndex = 6
        Combo_NewCde.ValueMember = "UniqueID"
        ' 
        ' dBindNewCde
        ' 
        dBindNewCde.DataSource = GetType(Objets.ModeleCommande.BonCommande)
        ' 
        ' Lbl_TypeBon
        ' 
        Lbl_TypeBon.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        Lbl_TypeBon.Location = New Point(316, 352)
        Lbl_TypeBon.Name = "Lbl_TypeBon"
        Lbl_TypeBon.Size = New Size(113, 16)
        Lbl_TypeBon.TabIndex = 5
        Lbl_TypeBon.Values.Text = "Nouvelle commande"
        ' 
        ' Btn_New
        ' 
        Btn_New.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Btn_New.Location = New Point(675, 346)
        Btn_New.Name = "Btn_New"
        Btn_New.Size = New Size(60, 25)
        Btn_New.TabIndex = 7
        Btn_New.Values.Image = CType(resources.GetObject("Btn_New.Values.Image"), Image)
        Btn_New.Values.Text = "Créer"
        ' 
        ' Btn_CreerLot
        ' 
        Btn_CreerLot.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        Btn_CreerLot.Location = New Point(424, 378)
        Btn_CreerLot.Name = "Btn_CreerLot"
        Btn_CreerLot.Size = New Size(191, 24)
        Btn_CreerLot.TabIndex = 10
        Btn_CreerLot.Values.Image = CType(resources.GetObject("Btn_CreerLot.Values.Image"), Image)
        Btn_CreerLot.Values.Text = "Constituer un lot de commandes"
        ' 
        ' Btn_EditComFabr
        ' 
        Btn_EditComFabr.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        Btn_EditComFabr.Location = New Point(205, 377)
        Btn_EditComFabr.Name = "Btn_EditComFabr"
        Btn_EditComFabr.Size = New Size(213, 25)
        Btn_EditComFabr.TabIndex = 9
        Btn_EditComFabr.Values.Image = CType(resources.GetObject("Btn_EditComFabr.Values.Image"), Image)
        Btn_EditComFabr.Values.Text = "Editer les bons fabricant en attente"
        ' 
        ' Btn_EditAllRecu
        ' 
        Btn_EditAllRecu.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        Btn_EditAllRecu.Location = New Point(6, 377)
        Btn_EditAllRecu.Name = "Btn_EditAllRecu"
        Btn_EditAllRecu.Size = New Size(193, 25)
        Btn_EditAllRecu.TabIndex = 8
        Btn_EditAllRecu.Values.Image = CType(resources.GetObject("Btn_EditAllRecu.Values.Image"), Image)
        Btn_EditAllRecu.Values.Text = "Editer tous les reçus en attente"
        ' 
        ' Btn_SupprimerCde
        ' 
        Btn_SupprimerCde.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        Btn_SupprimerCde.Location = New Point(62, 346)
        Btn_SupprimerCde.Name = "Btn_SupprimerCde"
        Btn_SupprimerCde.Size = New Size(248, 25)
        Btn_SupprimerCde.TabIndex = 0
        Btn_SupprimerCde.Values.Image = CType(resources.GetObject("Btn_SupprimerCde.Values.Image"), Image)
        Btn_SupprimerCde.Values.Text = "Supprimer les commandes sélectionnées"
        ' 
        ' dGrid_Commandes
        ' 
        dGrid_Commandes.AllowUserToAddRows = False
        dGrid_Commandes.AllowUserToDeleteRows = False
        dGrid_Commandes.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = Color.White
        DataGridViewCellStyle1.SelectionBackColor = Color.FromArgb(CByte(49), CByte(105), CByte(198))
        DataGridViewCellStyle1.SelectionForeColor = Color.White
        dGrid_Commandes.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        dGrid_Commandes.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        dGrid_Commandes.AutoGenerateColumns = False
        dGrid_Commandes.Columns.AddRange(New DataGridViewColumn() {Col_Selected, Col_NumCheptel, Col_Nom, Col_Commune, Col_LibelleAnnee, Col_LibelleNumeroCommande, Col_LibelleTypePrestation, Col_TotalTtc, Col_CommandeValidee, Col_LibelleTypeFacture, Col_NbCarnets, Col_NbFeuillets, Col_LibelleAvecBouclesR97OC, Col_DateEditionRecu, Col_DateEditBcFabricant})
        dGrid_Commandes.DataSource = dBindCommandes
        dGrid_Commandes.DisableContextMenu = False
        dGrid_Commandes.DisableTopLeftMenu = False
        dGrid_Commandes.Location = New Point(6, 58)
        dGrid_Commandes.Name = "dGrid_Commandes"
        dGrid_Commandes.RowHeadersWidth = 20
        dGrid_Commandes.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        dGrid_Commandes.Size = New Size(729, 282)
        dGrid_Commandes.TabIndex = 3
        ' 
        ' Col_Selected
        ' 
        Col_Selected.DataPropertyName = "Selected"
        Col_Selected.FillWeight = 20F
        Col_Selected.Frozen = True
        Col_Selected.HeaderText = "*"
        Col_Selected.Name = "Col_Selected"
        Col_Selected.Resizable = DataGridViewTriState.[False]
        Col_Selected.Width = 20
        ' 
        ' Col_NumCheptel
        ' 
        Col_NumCheptel.DataPropertyName = "IdentifiantTiers"
        Col_NumCheptel.FillWeight = 60F
        Col_NumCheptel.Frozen = True
        Col_NumCheptel.HeaderText = "Tiers"
        Col_NumCheptel.Name = "Col_NumCheptel"
        Col_NumCheptel.Resizable = DataGridViewTriState.[False]
        Col_NumCheptel.Width = 60
        ' 
        ' Col_Nom
        ' 
        Col_Nom.DataPropertyName = "DenominationTiers"
        Col_Nom.FillWeight = 190F
        Col_Nom.Frozen = True
        Col_Nom.HeaderText = "Nom"
        Col_Nom.Name = "Col_Nom"
        Col_Nom.Resizable = DataGridViewTriState.[False]
        Col_Nom.Width = 190
        ' 
        ' Col_Commune
        ' 
        Col_Commune.DataPropertyName = "CommuneTiers"
        Col_Commune.Frozen = True
        Col_Commune.HeaderText = "Commune"
        Col_Commune.Name = "Col_Commune"
        Col_Commune.Resizable = DataGridViewTriState.[False]
        ' 
        ' Col_LibelleAnnee
        ' 
        Col_LibelleAnnee.DataPropertyName = "LibelleAnnee"
        Col_LibelleAnnee.FillWeight = 40F
        Col_LibelleAnnee.Frozen = True
        Col_LibelleAnnee.HeaderText = "An."
        Col_LibelleAnnee.Name = "Col_LibelleAnnee"
        Col_LibelleAnnee.Resizable = DataGridViewTriState.[False]
        Col_LibelleAnnee.Width = 40
        ' 
        ' Col_LibelleNumeroCommande
        ' 
        Col_LibelleNumeroCommande.DataPropertyName = "LibelleNumeroCommande"
        Col_LibelleNumeroCommande.FillWeight = 50F
        Col_LibelleNumeroCommande.Frozen = True
        Col_LibelleNumeroCommande.HeaderText = "N°"
        Col_LibelleNumeroCommande.Name = "Col_LibelleNumeroCommande"
        Col_LibelleNumeroCommande.Resizable = DataGridViewTriState.[False]
        Col_LibelleNumeroCommande.Width = 50
        ' 
        ' Col_LibelleTypePrestation
        ' 
        Col_LibelleTypePrestation.DataPropertyName = "LibelleTypePrestation"
        Col_LibelleTypePrestation.FillWeight = 170F
        Col_LibelleTypePrestation.HeaderText = "Type de commande"
        Col_LibelleTypePrestation.Name = "Col_LibelleTypePrestation"
        Col_LibelleTypePrestation.Resizable = DataGridViewTriState.[False]
        Col_LibelleTypePrestation.Width = 170
        ' 
        ' Col_TotalTtc
        ' 
        Col_TotalTtc.DataPropertyName = "TotalTtc"
        DataGridViewCellStyle2.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle2.Format = "C2"
        Col_TotalTtc.DefaultCellStyle = DataGridViewCellStyle2
        Col_TotalTtc.FillWeight = 80F
        Col_TotalTtc.HeaderText = "Tot. TTC"
        Col_TotalTtc.Name = "Col_TotalTtc"
        Col_TotalTtc.Resizable = DataGridViewTriState.[False]
        Col_TotalTtc.Width = 80
        ' 
        ' Col_CommandeValidee
        ' 
        Col_CommandeValidee.DataPropertyName = "CommandeValidee"
        Col_CommandeValidee.FillWeight = 30F
        Col_CommandeValidee.HeaderText = "Val."
        Col_CommandeValidee.Name = "Col_CommandeValidee"
        Col_CommandeValidee.ToolTipText = "Commande validée"
        Col_CommandeValidee.Width = 30
        ' 
        ' Col_LibelleTypeFacture
        ' 
        Col_LibelleTypeFacture.DataPropertyName = "LibelleTypeFacture"
        DataGridViewCellStyle3.Alignment = DataGridViewContentAlignment.MiddleCenter
        Col_LibelleTypeFacture.DefaultCellStyle = DataGridViewCellStyle3
        Col_LibelleTypeFacture.FillWeight = 85F
        Col_LibelleTypeFacture.HeaderText = "Type Fact."
        Col_LibelleTypeFacture.Name = "Col_LibelleTypeFacture"
        Col_LibelleTypeFacture.Width = 85
        ' 
        ' Col_NbCarnets
        ' 
        Col_NbCarnets.DataPropertyName = "LibelleNombreCarnets"
        DataGridViewCellStyle4.Alignment = DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle4.NullValue = Nothing
        Col_NbCarnets.DefaultCellStyle = DataGridViewCellStyle4
        Col_NbCarnets.FillWeight = 60F
        Col_NbCarnets.HeaderText = "Carnets"
        Col_NbCarnets.Name = "Col_NbCarnets"
        Col_NbCarnets.ReadOnly = True
        Col_NbCarnets.Width = 60
        ' 
        ' Col_NbFeuillets
        ' 
        Col_NbFeuillets.DataPropertyName = "LibelleNombreFeuillets"
        DataGridViewCellStyle5.Alignment = DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle5.NullValue = Nothing
        Col_NbFeuillets.DefaultCellStyle = DataGridViewCellStyle5
        Col_NbFeuillets.FillWeight = 60F
        Col_NbFeuillets.HeaderText = "Feuillets"
        Col_NbFeuillets.Name = "Col_NbFeuillets"
        Col_NbFeuillets.ReadOnly = True
        Col_NbFeuillets.Width = 60
        ' 
        ' Col_LibelleAvecBouclesR97OC
        ' 
        Col_LibelleAvecBouclesR97OC.DataPropertyName = "LibelleAvecBouclesR97OC"
        DataGridViewCellStyle6.Alignment = DataGridViewContentAlignment.MiddleCenter
        Col_LibelleAvecBouclesR97OC.DefaultCellStyle = DataGridViewCellStyle6
        Col_LibelleAvecBouclesR97OC.FillWeight = 50F
        Col_LibelleAvecBouclesR97OC.HeaderText = "R97"
        Col_LibelleAvecBouclesR97OC.Name = "Col_LibelleAvecBouclesR97OC"
        Col_LibelleAvecBouclesR97OC.ReadOnly = True
        Col_LibelleAvecBouclesR97OC.ToolTipText = "Présence de boucles ovines/caprines R97"
        Col_LibelleAvecBouclesR97OC.Width = 50
        ' 
        ' Col_DateEditionRecu
        ' 
        Col_DateEditionRecu.DataPropertyName = "LibelleDateEditionRecu"
        DataGridViewCellStyle7.Alignment = DataGridViewContentAlignment.MiddleCenter
        Col_DateEditionRecu.DefaultCellStyle = DataGridViewCellStyle7
        Col_DateEditionRecu.HeaderText = "Dt. Edit. Recu"
        Col_DateEditionRecu.Name = "Col_DateEditionRecu"
        ' 
        ' Col_DateEditBcFabricant
        ' 
        Col_DateEditBcFabricant.DataPropertyName = "LibelleDateEditionBonFabricant"
        DataGridViewCellStyle8.Alignment = DataGridViewContentAlignment.MiddleCenter
        Col_DateEditBcFabricant.DefaultCellStyle = DataGridViewCellStyle8
        Col_DateEditBcFabricant.FillWeight = 120F
        Col_DateEditBcFabricant.HeaderText = "Dt. Edit. Bon Fab."
        Col_DateEditBcFabricant.Name = "Col_DateEditBcFabricant"
        Col_DateEditBcFabricant.ReadOnly = True
        Col_DateEditBcFabricant.Resizable = DataGridViewTriState.[False]
        Col_DateEditBcFabricant.Width = 120
        ' 
        ' dBindCommandes
        ' 
        dBindCommandes.DataSource = GetType(Objets.Commande)
        ' 
        ' KryptonGroup1
        ' 
        KryptonGroup1.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        KryptonGroup1.Location = New Point(3, 3)
        KryptonGroup1.Name = "KryptonGroup1"
        ' 
        ' KryptonGroup1.Panel
        ' 
        KryptonGroup1.Panel.Controls.Add(ctlAnnee)
        KryptonGroup1.Panel.Controls.Add(ctlOrganisme)
        KryptonGroup1.Panel.Controls.Add(KryptonLabel2)
        KryptonGroup1.Panel.Controls.Add(Txt_LibCategorie)
        KryptonGroup1.Panel.Controls.Add(Txt_IdCategorie)
        KryptonGroup1.Panel.Controls.Add(Lbl_Categorie)
        KryptonGroup1.Size = New Size(747, 64)
        KryptonGroup1.StateCommon.Border.DrawBorders = CType((((PaletteDrawBorders.Top Or PaletteDrawBorders.Bottom) Or PaletteDrawBorders.Left) Or PaletteDrawBorders.Right), PaletteDrawBorders)
        KryptonGroup1.StateCommon.Border.ImageStyle = PaletteImageStyle.Inherit
        KryptonGroup1.StateCommon.Border.Rounding = 7
        KryptonGroup1.TabIndex = 0
        ' 
        ' ctlAnnee
        ' 
        ctlAnnee.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.OneColor
        ctlAnnee.Font = New Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        ctlAnnee.Location = New Point(159, 33)
        ctlAnnee.Name = "ctlAnnee"
        ctlAnnee.Size = New Size(119, 18)
        ctlAnnee.TabIndex = 7
        ctlAnnee.Titre = "Campagne"
        ' 
        ' ctlOrganisme
        ' 
        ctlOrganisme.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.OneColor
        ctlOrganisme.Comptabilite = Nothing
        ctlOrganisme.Font = New Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        ctlOrganisme.ListeEnabled = False
        ctlOrganisme.LoadMode = Lordaren.Winforms.Krypton.Controls.CtlOrganismeLoadMode.UtiliserContexteSecurite
        ctlOrganisme.Location = New Point(6, 33)
        ctlOrganisme.MinimumSize = New Size(103, 20)
        ctlOrganisme.Name = "ctlOrganisme"
        ctlOrganisme.Organisme = Nothing
        ctlOrganisme.Size = New Size(147, 20)
        ctlOrganisme.TabIndex = 1
        ' 
        ' KryptonLabel2
        ' 
        KryptonLabel2.LabelStyle = LabelStyle.TitleControl
        KryptonLabel2.Location = New Point(3, 3)
        KryptonLabel2.Name = "KryptonLabel2"
        KryptonLabel2.Size = New Size(299, 24)
        KryptonLabel2.TabIndex = 0
        KryptonLabel2.Values.Text = "Sélection des commandes en cours"
        ' 
        ' KryptonGroup2
        ' 
        KryptonGroup2.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        KryptonGroup2.Location = New Point(3, 73)
        KryptonGroup2.Name = "KryptonGroup2"
        ' 
        ' KryptonGroup2.Panel
        ' 
        KryptonGroup2.Panel.Controls.Add(KryptonLabel3)
        KryptonGroup2.Panel.Controls.Add(GroupBoxPanel1)
        KryptonGroup2.Panel.Controls.Add(MultiSel_Liste)
        KryptonGroup2.Panel.Controls.Add(KryptonLabel1)
        KryptonGroup2.Panel.Controls.Add(Lbl_TypeBon)
        KryptonGroup2.Panel.Controls.Add(dGrid_Commandes)
        KryptonGroup2.Panel.Controls.Add(Btn_SupprimerCde)
        KryptonGroup2.Panel.Controls.Add(Btn_CreerLot)
        KryptonGroup2.Panel.Controls.Add(Btn_New)
        KryptonGroup2.Panel.Controls.Add(Btn_EditComFabr)
        KryptonGroup2.Panel.Controls.Add(Combo_NewCde)
        KryptonGroup2.Panel.Controls.Add(Btn_PrintListe)
        KryptonGroup2.Panel.Controls.Add(Btn_EditAllRecu)
        KryptonGroup2.Size = New Size(747, 418)
        KryptonGroup2.StateCommon.Border.DrawBorders = CType((((PaletteDrawBorders.Top Or PaletteDrawBorders.Bottom) Or PaletteDrawBorders.Left) Or PaletteDrawBorders.Right), PaletteDrawBorders)
        KryptonGroup2.StateCommon.Border.ImageStyle = PaletteImageStyle.Inherit
        KryptonGroup2.StateCommon.Border.Rounding = 7
        KryptonGroup2.TabIndex = 1
        ' 
        ' KryptonLabel3
        ' 
        KryptonLabel3.LabelStyle = LabelStyle.TitleControl
        KryptonLabel3.Location = New Point(6, 27)
        KryptonLabel3.Name = "KryptonLabel3"
        KryptonLabel3.Size = New Size(82, 24)
        KryptonLabel3.TabIndex = 12
        KryptonLabel3.Values.Text = "en cours"
        ' 
        ' GroupBoxPanel1
        ' 
        GroupBoxPanel1.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        GroupBoxPanel1.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.OneColor
        DirectCast(GroupBoxPanel1, KryptonGroupBox).CaptionStyle = LabelStyle.GroupBoxCaption
        DirectCast(GroupBoxPanel1, KryptonGroupBox).GroupBorderStyle = PaletteBorderStyle.ControlGroupBox
        GroupBoxPanel1.Location = New Point(197, 3)
        DirectCast(GroupBoxPanel1, KryptonGroupBox).Name = "GroupBoxPanel1"
        ' 
        ' GroupBoxPanel1.Panel
        ' 
        DirectCast(GroupBoxPanel1, KryptonGroupBox).Panel.Controls.Add(ckBellemex)
        DirectCast(GroupBoxPanel1, KryptonGroupBox).Panel.Controls.Add(btnFiltrer)
        DirectCast(GroupBoxPanel1, KryptonGroupBox).Panel.Controls.Add(cmbDepartement)
        DirectCast(GroupBoxPanel1, KryptonGroupBox).Panel.Controls.Add(ckPrelevement)
        DirectCast(GroupBoxPanel1, KryptonGroupBox).Panel.Controls.Add(ckFacture)
        DirectCast(GroupBoxPanel1, KryptonGroupBox).Panel.Controls.Add(ckRecu)
        GroupBoxPanel1.Size = New Size(538, 49)
        GroupBoxPanel1.TabIndex = 2
        DirectCast(GroupBoxPanel1, KryptonGroupBox).Values.Heading = "Filtrer les commandes"
        ' 
        ' ckBellemex
        ' 
        ckBellemex.Checked = True
        ckBellemex.CheckState = CheckState.Checked
        ckBellemex.Location = New Point(221, 6)
        ckBellemex.Name = "ckBellemex"
        ckBellemex.Size = New Size(75, 16)
        ckBellemex.TabIndex = 3
        ckBellemex.Values.Text = "BELLEMEX"
        ' 
        ' btnFiltrer
        ' 
        btnFiltrer.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnFiltrer.Location = New Point(476, 2)
        btnFiltrer.Name = "btnFiltrer"
        btnFiltrer.Size = New Size(55, 24)
        btnFiltrer.TabIndex = 5
        btnFiltrer.Values.Text = "Filtrer"
        ' 
        ' cmbDepartement
        ' 
        cmbDepartement.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        cmbDepartement.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.OneColor
        cmbDepartement.Font = New Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        cmbDepartement.Location = New Point(302, 4)
        cmbDepartement.Name = "cmbDepartement"
        cmbDepartement.Size = New Size(168, 18)
        cmbDepartement.TabIndex = 4
        cmbDepartement.Titre = "Département"
        ' 
        ' ckPrelevement
        ' 
        ckPrelevement.Checked = True
        ckPrelevement.CheckState = CheckState.Checked
        ckPrelevement.Location = New Point(128, 6)
        ckPrelevement.Name = "ckPrelevement"
        ckPrelevement.Size = New Size(87, 16)
        ckPrelevement.TabIndex = 2
        ckPrelevement.Values.Text = "Prélèvement"
        ' 
        ' ckFacture
        ' 
        ckFacture.Checked = True
        ckFacture.CheckState = CheckState.Checked
        ckFacture.Location = New Point(60, 6)
        ckFacture.Name = "ckFacture"
        ckFacture.Size = New Size(62, 16)
        ckFacture.TabIndex = 1
        ckFacture.Values.Text = "Facture"
        ' 
        ' ckRecu
        ' 
        ckRecu.Checked = True
        ckRecu.CheckState = CheckState.Checked
        ckRecu.Location = New Point(4, 6)
        ckRecu.Name = "ckRecu"
        ckRecu.Size = New Size(50, 16)
        ckRecu.TabIndex = 0
        ckRecu.Values.Text = "Reçu"
        ' 
        ' MultiSel_Liste
        ' 
        MultiSel_Liste.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        MultiSel_Liste.Location = New Point(6, 346)
        MultiSel_Liste.MaximumSize = New Size(50, 25)
        MultiSel_Liste.MinimumSize = New Size(50, 25)
        MultiSel_Liste.Name = "MultiSel_Liste"
        MultiSel_Liste.Size = New Size(50, 25)
        MultiSel_Liste.TabIndex = 4
        ' 
        ' KryptonLabel1
        ' 
        KryptonLabel1.LabelStyle = LabelStyle.TitleControl
        KryptonLabel1.Location = New Point(3, 3)
        KryptonLabel1.Name = "KryptonLabel1"
        KryptonLabel1.Size = New Size(188, 24)
        KryptonLabel1.TabIndex = 1
        KryptonLabel1.Values.Text = "Liste des commandes"
        ' 
        ' CommandesActives
        ' 
        AutoScaleDimensions = New SizeF(6F, 14F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(753, 551)
        Controls.Add(KryptonGroup2)
        Controls.Add(KryptonGroup1)
        Controls.Add(Btn_Fermer)
        Cursor = Cursors.Default
        Icon = CType(resources.GetObject("$this.Icon"), Icon)
        MinimumSize = New Size(761, 585)
        Name = "CommandesActives"
        ShowStatusStrip = True
        StartPosition = FormStartPosition.CenterParent
        Text = "Commande - Gestion des commandes en cours"
        Controls.SetChildIndex(Btn_Fermer, 0)
        Controls.SetChildIndex(KryptonGroup1, 0)
        Controls.SetChildIndex(KryptonGroup2, 0)
        CType(Combo_NewCde, ISupportInitialize).EndInit()
        CType(dBindNewCde, ISupportInitialize).EndInit()
        CType(dGrid_Commandes, ISupportInitialize).EndInit()
        CType(dBindCommandes, ISupportInitialize).EndInit()
        CType(KryptonGroup1.Panel, ISupportInitialize).EndInit()
        KryptonGroup1.Panel.ResumeLayout(False)
        KryptonGroup1.Panel.PerformLayout()
        CType(KryptonGroup1, ISupportInitialize).EndInit()
        KryptonGroup1.ResumeLayout(False)
        CType(ctlAnnee, ISupportInitialize).EndInit()
        CType(ctlOrganisme, ISupportInitialize).EndInit()
        CType(KryptonGroup2.Panel, ISupportInitialize).EndInit()
        KryptonGroup2.Panel.ResumeLayout(False)
        KryptonGroup2.Panel.PerformLayout()
        CType(KryptonGroup2, ISupportInitialize).EndInit()
        KryptonGroup2.ResumeLayout(False)
        CType(DirectCast(GroupBoxPanel1, KryptonGroupBox).Panel, ISupportInitialize).EndInit()
        DirectCast(GroupBoxPanel1, KryptonGroupBox).Panel.ResumeLayout(False)
        DirectCast(GroupBoxPanel1, KryptonGroupBox).Panel.PerformLayout()
        CType(GroupBoxPanel1, ISupportInitialize).EndInit()
        GroupBoxPanel1.ResumeLayout(False)
        CType(cmbDepartement, ISupportInitialize).EndInit()
        CType(MultiSel_Liste, ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()
    End Sub
    Private WithEvents dBindCommandes As BindingSource
    Private WithEvents Btn_Fermer As KryptonButton
    Private WithEvents dGrid_Commandes As GallaTor.Winforms.Krypton.Controls.DataGridView
    Private WithEvents Btn_CreerLot As KryptonButton
    Private WithEvents Btn_EditComFabr As KryptonButton
    Private WithEvents Btn_EditAllRecu As KryptonButton
    Private WithEvents Btn_SupprimerCde As KryptonButton
    Private WithEvents Combo_NewCde As KryptonComboBox
    Private WithEvents Lbl_TypeBon As KryptonLabel
    Private WithEvents Btn_New As KryptonButton
    Private WithEvents dBindNewCde As BindingSource
    Private WithEvents Lbl_Categorie As KryptonLabel
    Private WithEvents Txt_IdCategorie As KryptonTextBox
    Private WithEvents Btn_PrintListe As KryptonButton
    Private WithEvents KryptonGroup1 As KryptonGroup
    Private WithEvents KryptonGroup2 As KryptonGroup
    Private WithEvents KryptonLabel2 As KryptonLabel
    Private WithEvents KryptonLabel1 As KryptonLabel
    Private WithEvents MultiSel_Liste As MultiSelect
    Private WithEvents ctlOrganisme As Lordaren.Winforms.Krypton.Controls.OrganismeSelector
    Private WithEvents ctlAnnee As AnneeSelector
    Private WithEvents Txt_LibCategorie As KryptonTextBox
    Private WithEvents GroupBoxPanel1 As GroupBoxPanel
    Private WithEvents ckPrelevement As KryptonCheckBox
    Private WithEvents ckFacture As KryptonCheckBox
    Private WithEvents ckRecu As KryptonCheckBox
    Private WithEvents cmbDepartement As Lordaren.Winforms.Krypton.Controls.DepartementSelector
    Private WithEvents btnFiltrer As KryptonButton
    Private WithEvents KryptonLabel3 As KryptonLabel
    Private WithEvents ckBellemex As KryptonCheckBox
    Friend WithEvents Col_Selected As DataGridViewCheckBoxColumn
    Friend WithEvents Col_NumCheptel As DataGridViewTextBoxColumn
    Friend WithEvents Col_Nom As DataGridViewTextBoxColumn
    Friend WithEvents Col_Commune As DataGridViewTextBoxColumn
    Friend WithEvents Col_LibelleAnnee As DataGridViewTextBoxColumn
    Friend WithEvents Col_LibelleNumeroCommande As DataGridViewTextBoxColumn
    Friend WithEvents Col_LibelleTypePrestation As DataGridViewTextBoxColumn
    Friend WithEvents Col_TotalTtc As DataGridViewTextBoxColumn
    Friend WithEvents Col_CommandeValidee As DataGridViewCheckBoxColumn
    Friend WithEvents Col_LibelleTypeFacture As DataGridViewTextBoxColumn
    Friend WithEvents Col_NbCarnets As DataGridViewTextBoxColumn
    Friend WithEvents Col_NbFeuillets As DataGridViewTextBoxColumn
    Friend WithEvents Col_LibelleAvecBouclesR97OC As DataGridViewTextBoxColumn
    Friend WithEvents Col_DateEditionRecu As DataGridViewTextBoxColumn
    Friend WithEvents Col_DateEditBcFabricant As DataGridViewTextBoxColumn
End Class
End Namespace
