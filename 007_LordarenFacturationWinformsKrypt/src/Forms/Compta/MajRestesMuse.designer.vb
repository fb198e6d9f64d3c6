Namespace Forms.Compta
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public NotInheritable Class MajRestesMuse
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MajRestesMuse))
        Dim dgvCellStyle3 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim dgvCellStyle4 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim dgvCellStyle5 As DataGridViewCellStyle = New DataGridViewCellStyle()
        KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Btn_Fermer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        KryptonGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
        btnReset = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        btnConfronter = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        ctlComptabilite = New Lordaren.Facturation.Winforms.Krypton.Controls.ComptabiliteSelector()
        ctlFichierMuse = New GallaTor.Winforms.Krypton.Controls.LabeledOpenFileTextBox()
        KryptonLabel2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        KryptonLabel3 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        KryptonGroup2 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
        dGridTiers = New GallaTor.Winforms.Krypton.Controls.DataGridView()
        Selected = New DataGridViewCheckBoxColumn()
        colAction = New DataGridViewTextBoxColumn()
        colNomTiers = New DataGridViewTextBoxColumn()
        NumeroCheptel = New DataGridViewTextBoxColumn()
        Destinataire = New DataGridViewTextBoxColumn()
        RaisonSociale = New DataGridViewTextBoxColumn()
        colDateTitre = New DataGridViewTextBoxColumn()
        colLibelleNumeroTitre = New DataGridViewTextBoxColumn()
        colTypeFacture = New DataGridViewTextBoxColumn()
        colTotalTTC = New DataGridViewTextBoxColumn()
        colDateDerniereRelance = New DataGridViewTextBoxColumn()
        LibelleNiveauRelance = New DataGridViewTextBoxColumn()
        ResteAPayer = New DataGridViewTextBoxColumn()
        dBindTitres = New BindingSource(components)
        KryptonLabel5 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        KryptonGroup3 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
        btnValiderMajTitres = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        MultiSel_Liste = New GallaTor.Winforms.Krypton.Controls.MultiSelect()
        CType(KryptonGroup1, ComponentModel.ISupportInitialize).BeginInit()
        CType(KryptonGroup1.Panel, ComponentModel.ISupportInitialize).BeginInit()
        KryptonGroup1.Panel.SuspendLayout()
        KryptonGroup1.SuspendLayout()
        CType(ctlComptabilite, ComponentModel.ISupportInitialize).BeginInit()
        CType(ctlFichierMuse, ComponentModel.ISupportInitialize).BeginInit()
        CType(KryptonGroup2, ComponentModel.ISupportInitialize).BeginInit()
        CType(KryptonGroup2.Panel, ComponentModel.ISupportInitialize).BeginInit()
        KryptonGroup2.Panel.SuspendLayout()
        KryptonGroup2.SuspendLayout()
        CType(dGridTiers, ComponentModel.ISupportInitialize).BeginInit()
        CType(dBindTitres, ComponentModel.ISupportInitialize).BeginInit()
        CType(KryptonGroup3, ComponentModel.ISupportInitialize).BeginInit()
        CType(KryptonGroup3.Panel, ComponentModel.ISupportInitialize).BeginInit()
        KryptonGroup3.Panel.SuspendLayout()
        KryptonGroup3.SuspendLayout()
        CType(MultiSel_Liste, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' KryptonLabel1
        ' 
        KryptonLabel1.Location = New Drawing.Point(9, 31)
        KryptonLabel1.Name = "KryptonLabel1"
        KryptonLabel1.Size = New Drawing.Size(96, 16)
        KryptonLabel1.TabIndex = 6
        KryptonLabel1.Values.Text = "Type d'extraction"
        ' 
        ' Btn_Fermer
        ' 
        Btn_Fermer.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        Btn_Fermer.Location = New Drawing.Point(783, 3)
        Btn_Fermer.Name = "Btn_Fermer"
        Btn_Fermer.Size = New Drawing.Size(92, 25)
        Btn_Fermer.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Btn_Fermer.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Btn_Fermer.TabIndex = 2
        Btn_Fermer.Values.Image = CType(resources.GetObject("Btn_Fermer.Values.Image"), Drawing.Image)
        Btn_Fermer.Values.Text = "Fermer"
        ' 
        ' KryptonGroup1
        ' 
        KryptonGroup1.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        KryptonGroup1.Location = New Drawing.Point(3, 86)
        KryptonGroup1.Name = "KryptonGroup1"
        ' 
        ' KryptonGroup1.Panel
        ' 
        KryptonGroup1.Panel.Controls.Add(btnReset)
        KryptonGroup1.Panel.Controls.Add(btnConfronter)
        KryptonGroup1.Panel.Controls.Add(ctlComptabilite)
        KryptonGroup1.Panel.Controls.Add(ctlFichierMuse)
        KryptonGroup1.Panel.Controls.Add(KryptonLabel2)
        KryptonGroup1.Size = New Drawing.Size(884, 95)
        KryptonGroup1.StateCommon.Border.DrawBorders = ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.All
        KryptonGroup1.StateCommon.Border.Rounding = 7
        KryptonGroup1.TabIndex = 0
        ' 
        ' btnReset
        ' 
        btnReset.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnReset.Location = New Drawing.Point(725, 56)
        btnReset.Name = "btnReset"
        btnReset.Size = New Drawing.Size(147, 25)
        btnReset.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        btnReset.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        btnReset.TabIndex = 4
        btnReset.Values.Image = CType(resources.GetObject("btnReset.Values.Image"), Drawing.Image)
        btnReset.Values.Text = "Réinitialiser la fenêtre"
        ' 
        ' btnConfronter
        ' 
        btnConfronter.Location = New Drawing.Point(6, 57)
        btnConfronter.Name = "btnConfronter"
        btnConfronter.Size = New Drawing.Size(208, 25)
        btnConfronter.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        btnConfronter.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        btnConfronter.TabIndex = 3
        btnConfronter.Values.Image = CType(resources.GetObject("btnConfronter.Values.Image"), Drawing.Image)
        btnConfronter.Values.Text = "Confronter et analyser les données"
        ' 
        ' ctlComptabilite
        ' 
        ctlComptabilite.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        ctlComptabilite.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Normal
        ctlComptabilite.Comptabilite = Nothing
        ctlComptabilite.Font = New System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(0))
        ctlComptabilite.Titre = "Comptabilité"
        ctlComptabilite.LoadMode = Lordaren.Facturation.Winforms.Krypton.Controls.ComptabiliteSelectorLoadMode.UtiliserContexteSecuriteAvecMuse
        ctlComptabilite.Location = New Drawing.Point(546, 32)
        ctlComptabilite.Name = "ctlComptabilite"
        ctlComptabilite.Size = New Drawing.Size(326, 21)
        ctlComptabilite.TabIndex = 2
        ' 
        ' ctlFichierMuse
        ' 
        ctlFichierMuse.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        ctlFichierMuse.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Normal
        ctlFichierMuse.Font = New System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(0))
        ctlFichierMuse.LabelText = "Fichier de restes Muse à charger"
        ctlFichierMuse.Location = New Drawing.Point(6, 32)
        ctlFichierMuse.Name = "ctlFichierMuse"
        ctlFichierMuse.Size = New Drawing.Size(534, 22)
        ctlFichierMuse.TabIndex = 1
        ' 
        ' KryptonLabel2
        ' 
        KryptonLabel2.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitlePanel
        KryptonLabel2.Location = New Drawing.Point(3, 3)
        KryptonLabel2.Name = "KryptonLabel2"
        KryptonLabel2.Size = New Drawing.Size(511, 29)
        KryptonLabel2.TabIndex = 0
        KryptonLabel2.Values.Text = "Sélection du fichier Muse et de la comptabilité concernée"
        ' 
        ' KryptonLabel3
        ' 
        KryptonLabel3.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitlePanel
        KryptonLabel3.Location = New Drawing.Point(3, 3)
        KryptonLabel3.Name = "KryptonLabel3"
        KryptonLabel3.Size = New Drawing.Size(316, 24)
        KryptonLabel3.TabIndex = 0
        KryptonLabel3.Values.Text = "Paramètres de sélection des cheptels"
        ' 
        ' KryptonGroup2
        ' 
        KryptonGroup2.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        KryptonGroup2.Location = New Drawing.Point(3, 187)
        KryptonGroup2.Name = "KryptonGroup2"
        ' 
        ' KryptonGroup2.Panel
        ' 
        KryptonGroup2.Panel.Controls.Add(dGridTiers)
        KryptonGroup2.Panel.Controls.Add(KryptonLabel5)
        KryptonGroup2.Size = New Drawing.Size(884, 364)
        KryptonGroup2.StateCommon.Border.DrawBorders = ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.All
        KryptonGroup2.StateCommon.Border.Rounding = 7
        KryptonGroup2.TabIndex = 1
        ' 
        ' dGridTiers
        ' 
        dGridTiers.AllowUserToAddRows = False
        dGridTiers.AllowUserToDeleteRows = False
        dGridTiers.AllowUserToResizeRows = False
        dgvCellStyle3.BackColor = Color.White
        dgvCellStyle3.SelectionBackColor = Color.FromArgb(CByte(49), CByte(105), CByte(198))
        dgvCellStyle3.SelectionForeColor = Color.White
        dGridTiers.AlternatingRowsDefaultCellStyle = dgvCellStyle3
        dGridTiers.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        dGridTiers.AutoGenerateColumns = False
        dGridTiers.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        dGridTiers.Columns.AddRange(New DataGridViewColumn() {Selected, colAction, colNomTiers, NumeroCheptel, Destinataire, RaisonSociale, colDateTitre, colLibelleNumeroTitre, colTypeFacture, colTotalTTC, colDateDerniereRelance, LibelleNiveauRelance, ResteAPayer})
        dGridTiers.DataSource = dBindTitres
        dGridTiers.DisableContextMenu = False
        dGridTiers.DisableTopLeftMenu = False
        dGridTiers.Location = New Drawing.Point(6, 33)
        dGridTiers.Name = "dGridTiers"
        dGridTiers.RowHeadersWidth = 20
        dGridTiers.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
        dGridTiers.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        dGridTiers.Size = New Drawing.Size(866, 322)
        dGridTiers.TabIndex = 1
        ' 
        ' Selected
        ' 
        Selected.DataPropertyName = "Selected"
        Selected.HeaderText = "*"
        Selected.Name = "Selected"
        Selected.Width = 22
        ' 
        ' colAction
        ' 
        colAction.DataPropertyName = "LibelleAction"
        colAction.HeaderText = "Action de mise à jour"
        colAction.Name = "colAction"
        colAction.ReadOnly = True
        colAction.Width = 148
        ' 
        ' colNomTiers
        ' 
        colNomTiers.DataPropertyName = "CodeTiers"
        colNomTiers.HeaderText = "Tiers"
        colNomTiers.Name = "colNomTiers"
        colNomTiers.ReadOnly = True
        colNomTiers.Width = 61
        ' 
        ' NumeroCheptel
        ' 
        NumeroCheptel.DataPropertyName = "FirstFactureNumeroCheptel"
        NumeroCheptel.HeaderText = "Cheptel"
        NumeroCheptel.Name = "NumeroCheptel"
        NumeroCheptel.Width = 77
        ' 
        ' Destinataire
        ' 
        Destinataire.DataPropertyName = "FirstFactureDenominationTiers"
        Destinataire.HeaderText = "Nom tiers"
        Destinataire.Name = "Destinataire"
        Destinataire.Width = 88
        ' 
        ' RaisonSociale
        ' 
        RaisonSociale.DataPropertyName = "FirstFactureLibelleTypePrestation"
        RaisonSociale.HeaderText = "Prestation"
        RaisonSociale.Name = "RaisonSociale"
        RaisonSociale.Width = 89
        ' 
        ' colDateTitre
        ' 
        colDateTitre.DataPropertyName = "DateTitre"
        colDateTitre.HeaderText = "Dt. Titre"
        colDateTitre.Name = "colDateTitre"
        colDateTitre.ReadOnly = True
        colDateTitre.Width = 78
        ' 
        ' colLibelleNumeroTitre
        ' 
        colLibelleNumeroTitre.DataPropertyName = "Lettrage"
        colLibelleNumeroTitre.HeaderText = "N° Titre"
        colLibelleNumeroTitre.Name = "colLibelleNumeroTitre"
        colLibelleNumeroTitre.ReadOnly = True
        colLibelleNumeroTitre.Width = 77
        ' 
        ' colTypeFacture
        ' 
        colTypeFacture.DataPropertyName = "LibelleTypeFacture"
        colTypeFacture.HeaderText = "Type fact."
        colTypeFacture.Name = "colTypeFacture"
        colTypeFacture.ReadOnly = True
        colTypeFacture.Width = 87
        ' 
        ' colTotalTTC
        ' 
        colTotalTTC.DataPropertyName = "MontantTtc"
        dgvCellStyle4.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvCellStyle4.Format = "C2"
        colTotalTTC.DefaultCellStyle = dgvCellStyle4
        colTotalTTC.HeaderText = "Tot. TTC"
        colTotalTTC.Name = "colTotalTTC"
        colTotalTTC.ReadOnly = True
        colTotalTTC.Width = 80
        ' 
        ' colDateDerniereRelance
        ' 
        colDateDerniereRelance.DataPropertyName = "DateDerniereRelance"
        colDateDerniereRelance.HeaderText = "Dt. dern. relance"
        colDateDerniereRelance.Name = "colDateDerniereRelance"
        colDateDerniereRelance.ReadOnly = True
        colDateDerniereRelance.Width = 122
        ' 
        ' LibelleNiveauRelance
        ' 
        LibelleNiveauRelance.DataPropertyName = "LibelleNiveauRelance"
        LibelleNiveauRelance.HeaderText = "Niveau relance"
        LibelleNiveauRelance.Name = "LibelleNiveauRelance"
        LibelleNiveauRelance.Width = 114
        ' 
        ' ResteAPayer
        ' 
        ResteAPayer.DataPropertyName = "ResteAPayer"
        dgvCellStyle5.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvCellStyle5.Format = "C2"
        ResteAPayer.DefaultCellStyle = dgvCellStyle5
        ResteAPayer.HeaderText = "Reste à payer"
        ResteAPayer.Name = "ResteAPayer"
        ResteAPayer.Width = 105
        ' 
        ' dBindTitres
        ' 
        dBindTitres.AllowNew = False
        dBindTitres.DataSource = GetType(Facturation.Objets.TitreMuse)
        ' 
        ' KryptonLabel5
        ' 
        KryptonLabel5.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitlePanel
        KryptonLabel5.Location = New Drawing.Point(3, 3)
        KryptonLabel5.Name = "KryptonLabel5"
        KryptonLabel5.Size = New Drawing.Size(272, 29)
        KryptonLabel5.TabIndex = 0
        KryptonLabel5.Values.Text = "Liste des titres à mettre à jour"
        ' 
        ' KryptonGroup3
        ' 
        KryptonGroup3.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        KryptonGroup3.Location = New Drawing.Point(3, 557)
        KryptonGroup3.Name = "KryptonGroup3"
        ' 
        ' KryptonGroup3.Panel
        ' 
        KryptonGroup3.Panel.Controls.Add(btnValiderMajTitres)
        KryptonGroup3.Panel.Controls.Add(MultiSel_Liste)
        KryptonGroup3.Panel.Controls.Add(Btn_Fermer)
        KryptonGroup3.Size = New Drawing.Size(884, 37)
        KryptonGroup3.StateCommon.Border.DrawBorders = ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.All
        KryptonGroup3.StateCommon.Border.Rounding = 7
        KryptonGroup3.TabIndex = 2
        ' 
        ' btnValiderMajTitres
        ' 
        btnValiderMajTitres.Anchor = AnchorStyles.Top
        btnValiderMajTitres.Location = New Drawing.Point(309, 3)
        btnValiderMajTitres.Name = "btnValiderMajTitres"
        btnValiderMajTitres.Size = New Drawing.Size(261, 25)
        btnValiderMajTitres.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        btnValiderMajTitres.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        btnValiderMajTitres.TabIndex = 0
        btnValiderMajTitres.Values.Image = CType(resources.GetObject("btnValiderMajTitres.Values.Image"), Drawing.Image)
        btnValiderMajTitres.Values.Text = "Valider la mise à jour des titres sélectionnés"
        ' 
        ' MultiSel_Liste
        ' 
        MultiSel_Liste.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        MultiSel_Liste.Location = New Drawing.Point(6, 3)
        MultiSel_Liste.MaximumSize = New Drawing.Size(50, 23)
        MultiSel_Liste.MinimumSize = New Drawing.Size(50, 23)
        MultiSel_Liste.Name = "MultiSel_Liste"
        MultiSel_Liste.Size = New Drawing.Size(50, 23)
        MultiSel_Liste.TabIndex = 1
        ' 
        ' MajRestesMuse
        ' 
        AutoScaleDimensions = New Drawing.SizeF(6F, 14F)
        AutoScaleMode = AutoScaleMode.Font
        BanniereImage = CType(resources.GetObject("$this.BanniereImage"), Drawing.Image)
        BanniereTexte = "Cet écran permet de mettre à jour l'état de paiement des titres gérés dans Muse dans la " & "base de données de facturation des services."
        BanniereTitre = "Mise à jour des paiements des titres à partir de l'état des restes de Muse"
        ClientSize = New Drawing.Size(890, 619)
        Controls.Add(KryptonGroup3)
        Controls.Add(KryptonGroup2)
        Controls.Add(KryptonGroup1)
        Cursor = Cursors.Default
        Icon = CType(resources.GetObject("$this.Icon"), Drawing.Icon)
        Name = "MajRestesMuse"
        ShowBanniere = True
        ShowStatusStrip = True
        Text = "Mise à jour des paiements de titres - Etat des restes Muse"
        Controls.SetChildIndex(KryptonGroup1, 0)
        Controls.SetChildIndex(KryptonGroup2, 0)
        Controls.SetChildIndex(KryptonGroup3, 0)
        CType(KryptonGroup1.Panel, ComponentModel.ISupportInitialize).EndInit()
        KryptonGroup1.Panel.ResumeLayout(False)
        KryptonGroup1.Panel.PerformLayout()
        CType(KryptonGroup1, ComponentModel.ISupportInitialize).EndInit()
        KryptonGroup1.ResumeLayout(False)
        CType(ctlComptabilite, ComponentModel.ISupportInitialize).EndInit()
        CType(ctlFichierMuse, ComponentModel.ISupportInitialize).EndInit()
        CType(KryptonGroup2.Panel, ComponentModel.ISupportInitialize).EndInit()
        KryptonGroup2.Panel.ResumeLayout(False)
        KryptonGroup2.Panel.PerformLayout()
        CType(KryptonGroup2, ComponentModel.ISupportInitialize).EndInit()
        KryptonGroup2.ResumeLayout(False)
        CType(dGridTiers, ComponentModel.ISupportInitialize).EndInit()
        CType(dBindTitres, ComponentModel.ISupportInitialize).EndInit()
        CType(KryptonGroup3.Panel, ComponentModel.ISupportInitialize).EndInit()
        KryptonGroup3.Panel.ResumeLayout(False)
        CType(KryptonGroup3, ComponentModel.ISupportInitialize).EndInit()
        KryptonGroup3.ResumeLayout(False)
        CType(MultiSel_Liste, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Private WithEvents Btn_Fermer As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents KryptonGroup1 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents KryptonLabel2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonLabel3 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonGroup2 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents KryptonLabel5 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonGroup3 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents dGridTiers As GallaTor.Winforms.Krypton.Controls.DataGridView
    Private WithEvents dBindTitres As System.Windows.Forms.BindingSource
    Private WithEvents MultiSel_Liste As GallaTor.Winforms.Krypton.Controls.MultiSelect
    Private WithEvents btnConfronter As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents ctlFichierMuse As GallaTor.Winforms.Krypton.Controls.LabeledOpenFileTextBox
    Private WithEvents ctlComptabilite As Lordaren.Facturation.Winforms.Krypton.Controls.ComptabiliteSelector
    Private WithEvents btnValiderMajTitres As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents btnReset As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Selected As DataGridViewCheckBoxColumn
    Private WithEvents colAction As DataGridViewTextBoxColumn
    Private WithEvents colNomTiers As DataGridViewTextBoxColumn
    Private WithEvents NumeroCheptel As DataGridViewTextBoxColumn
    Private WithEvents Destinataire As DataGridViewTextBoxColumn
    Private WithEvents RaisonSociale As DataGridViewTextBoxColumn
    Private WithEvents colDateTitre As DataGridViewTextBoxColumn
    Private WithEvents colLibelleNumeroTitre As DataGridViewTextBoxColumn
    Private WithEvents colTypeFacture As DataGridViewTextBoxColumn
    Private WithEvents colTotalTTC As DataGridViewTextBoxColumn
    Private WithEvents colDateDerniereRelance As DataGridViewTextBoxColumn
    Private WithEvents LibelleNiveauRelance As DataGridViewTextBoxColumn
    Private WithEvents ResteAPayer As DataGridViewTextBoxColumn
    Private WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
End Class
End Namespace
