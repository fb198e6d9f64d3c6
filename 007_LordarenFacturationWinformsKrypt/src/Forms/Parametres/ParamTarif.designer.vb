Namespace Forms.Parametres
Partial Class ParamTarif
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ParamTarif))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Annee = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Type = New System.Windows.Forms.DataGridViewTextBoxColumn
        Montant = New System.Windows.Forms.DataGridViewTextBoxColumn
        DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Btn_Imprimer = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Btn_Fermer = New ComponentFactory.Krypton.Toolkit.KryptonButton
        dGrid_TarifArticle = New GallaTor.Winforms.Krypton.Controls.DataGridView
        Col_Libelle = New System.Windows.Forms.DataGridViewTextBoxColumn
        Col_MontantUnitHT = New System.Windows.Forms.DataGridViewTextBoxColumn
        Col_TauxTVA = New System.Windows.Forms.DataGridViewTextBoxColumn
        LibelleCompletTva = New System.Windows.Forms.DataGridViewTextBoxColumn
        Col_DtDebValidite = New System.Windows.Forms.DataGridViewTextBoxColumn
        Col_DtFinValidite = New System.Windows.Forms.DataGridViewTextBoxColumn
        colRemisable = New System.Windows.Forms.DataGridViewCheckBoxColumn
        colCompteNumCompte = New System.Windows.Forms.DataGridViewTextBoxColumn
        colCompteReferenceComptaAnalytique = New System.Windows.Forms.DataGridViewTextBoxColumn
        IdentifiantTechnique = New System.Windows.Forms.DataGridViewTextBoxColumn
        colRythmeFacturationLibelle = New System.Windows.Forms.DataGridViewTextBoxColumn
        dBind_Tarif = New System.Windows.Forms.BindingSource(components)
        Btn_NewTarif = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Btn_EffacerTarif = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Btn_ModifierTarif = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Btn_SupprimerTarif = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Btn_AjouterTarif = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Txt_MontantUnitHT = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox
        dBind_ModifTarif = New System.Windows.Forms.BindingSource(components)
        Txt_TauxTVA = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox
        Txt_Libelle = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox
        TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        KryptonGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonGroup
        ctlOrg_Organisme = New Lordaren.Winforms.Krypton.Controls.OrganismeSelector
        KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        KryptonSplitContainer1 = New ComponentFactory.Krypton.Toolkit.KryptonSplitContainer
        KryptonSplitContainer2 = New ComponentFactory.Krypton.Toolkit.KryptonSplitContainer
        KryptonGroup3 = New ComponentFactory.Krypton.Toolkit.KryptonGroup
        btnReconduireTout = New ComponentFactory.Krypton.Toolkit.KryptonButton
        ckShowHiddenCategories = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox
        Btn_NewCategorie = New ComponentFactory.Krypton.Toolkit.KryptonButton
        KryptonLabel3 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Btn_EffacerCategorie = New ComponentFactory.Krypton.Toolkit.KryptonButton
        dGrid_CategorieArticle = New GallaTor.Winforms.Krypton.Controls.DataGridView
        Col_IDCategorie = New System.Windows.Forms.DataGridViewTextBoxColumn
        Col_LibCategorie = New System.Windows.Forms.DataGridViewTextBoxColumn
        dBind_Categorie = New System.Windows.Forms.BindingSource(components)
        Btn_ModifierCategorie = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Txt_IDCategorie = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox
        dBind_ModifCategorie = New System.Windows.Forms.BindingSource(components)
        Btn_SupprimerCategorie = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Txt_LibCategorie = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox
        Btn_AjouterCategorie = New ComponentFactory.Krypton.Toolkit.KryptonButton
        KryptonGroup4 = New ComponentFactory.Krypton.Toolkit.KryptonGroup
        btnReconduireCategorie = New ComponentFactory.Krypton.Toolkit.KryptonButton
        ckShowHiddenReferences = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox
        txtRefFournisseur = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox
        dBind_ModifReference = New System.Windows.Forms.BindingSource(components)
        cmbOffreService = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox
        ckEstArticleCotisation = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox
        txtCodeExterne = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox
        cmbTypeSpecial = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox
        Btn_NewReference = New ComponentFactory.Krypton.Toolkit.KryptonButton
        KryptonLabel4 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Btn_EffacerReference = New ComponentFactory.Krypton.Toolkit.KryptonButton
        dGrid_ReferenceArticle = New GallaTor.Winforms.Krypton.Controls.DataGridView
        colIDReference = New System.Windows.Forms.DataGridViewTextBoxColumn
        colLibReference = New System.Windows.Forms.DataGridViewTextBoxColumn
        colEstCVO = New ComponentFactory.Krypton.Toolkit.KryptonDataGridViewTextBoxColumn
        colCodeExterne = New System.Windows.Forms.DataGridViewTextBoxColumn
        colEstArticleCotisation = New System.Windows.Forms.DataGridViewCheckBoxColumn
        colOffreServiceIntitule = New System.Windows.Forms.DataGridViewTextBoxColumn
        colReferenceFournisseur = New System.Windows.Forms.DataGridViewTextBoxColumn
        dBind_Reference = New System.Windows.Forms.BindingSource(components)
        Btn_ModifierReference = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Txt_LibReference = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox
        Btn_SupprimerReference = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Txt_IDReference = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox
        Btn_AjouterReference = New ComponentFactory.Krypton.Toolkit.KryptonButton
        KryptonGroup2 = New ComponentFactory.Krypton.Toolkit.KryptonGroup
        btnReconduireTarif = New ComponentFactory.Krypton.Toolkit.KryptonButton
        btnLinkBellemex = New ComponentFactory.Krypton.Toolkit.KryptonButton
        cmbRythmeFacturation = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox
        cmbSecteurTva = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox
        cmbSectionAnalytique = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox
        cmbCompteBugetaire = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox
        ckEstRemisable = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox
        lblIdTarif = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        DtPick_DtFinValidite = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector
        DtPick_DtDebValidite = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector
        KryptonLabel2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        CType(Me.dGrid_TarifArticle, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dBind_Tarif, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Txt_MontantUnitHT, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dBind_ModifTarif, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Txt_TauxTVA, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Txt_Libelle, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonGroup1.Panel.SuspendLayout()
        Me.KryptonGroup1.SuspendLayout()
        CType(Me.ctlOrg_Organisme, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonSplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonSplitContainer1.Panel1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonSplitContainer1.Panel1.SuspendLayout()
        CType(Me.KryptonSplitContainer1.Panel2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonSplitContainer1.Panel2.SuspendLayout()
        Me.KryptonSplitContainer1.SuspendLayout()
        CType(Me.KryptonSplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonSplitContainer2.Panel1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonSplitContainer2.Panel1.SuspendLayout()
        CType(Me.KryptonSplitContainer2.Panel2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonSplitContainer2.Panel2.SuspendLayout()
        Me.KryptonSplitContainer2.SuspendLayout()
        CType(Me.KryptonGroup3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup3.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonGroup3.Panel.SuspendLayout()
        Me.KryptonGroup3.SuspendLayout()
        CType(Me.dGrid_CategorieArticle, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dBind_Categorie, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Txt_IDCategorie, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dBind_ModifCategorie, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Txt_LibCategorie, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup4.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonGroup4.Panel.SuspendLayout()
        Me.KryptonGroup4.SuspendLayout()
        CType(Me.txtRefFournisseur, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dBind_ModifReference, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbOffreService, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtCodeExterne, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbTypeSpecial, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dGrid_ReferenceArticle, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dBind_Reference, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Txt_LibReference, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Txt_IDReference, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonGroup2.Panel.SuspendLayout()
        Me.KryptonGroup2.SuspendLayout()
        CType(Me.cmbRythmeFacturation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbSecteurTva, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbSectionAnalytique, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbCompteBugetaire, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DtPick_DtFinValidite, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DtPick_DtDebValidite, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Annee
        '
        Annee.HeaderText = "An."
        Annee.Name = "Annee"
        Annee.ReadOnly = True
        Annee.Width = 40
        '
        'Type
        '
        Me.Type.HeaderText = "Type"
        Me.Type.Name = "Type"
        Me.Type.ReadOnly = True
        '
        'Montant
        '
        Montant.HeaderText = "Mont."
        Montant.Name = "Montant"
        Montant.ReadOnly = True
        '
        'DataGridViewTextBoxColumn1
        '
        DataGridViewTextBoxColumn1.DataPropertyName = "Parent"
        DataGridViewTextBoxColumn1.HeaderText = "Parent"
        DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        '
        'DataGridViewTextBoxColumn2
        '
        DataGridViewTextBoxColumn2.DataPropertyName = "Parent"
        DataGridViewTextBoxColumn2.HeaderText = "Parent"
        DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        '
        'Btn_Imprimer
        '
        Me.Btn_Imprimer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Imprimer.Location = New System.Drawing.Point(733, 28)
        Me.Btn_Imprimer.Name = "Btn_Imprimer"
        Me.Btn_Imprimer.Size = New System.Drawing.Size(172, 30)
        Me.Btn_Imprimer.TabIndex = 2
        Me.Btn_Imprimer.Values.Image = CType(resources.GetObject("Btn_Imprimer.Values.Image"), System.Drawing.Image)
        Me.Btn_Imprimer.Values.Text = "Imprimer la liste des tarifs"
        '
        'Btn_Fermer
        '
        Me.Btn_Fermer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Fermer.Location = New System.Drawing.Point(911, 28)
        Me.Btn_Fermer.Name = "Btn_Fermer"
        Me.Btn_Fermer.Size = New System.Drawing.Size(70, 30)
        Me.Btn_Fermer.TabIndex = 3
        Me.Btn_Fermer.Values.Image = CType(resources.GetObject("Btn_Fermer.Values.Image"), System.Drawing.Image)
        Me.Btn_Fermer.Values.Text = "Fermer"
        '
        'dGrid_TarifArticle
        '
        Me.dGrid_TarifArticle.AllowUserToAddRows = False
        Me.dGrid_TarifArticle.AllowUserToDeleteRows = False
        Me.dGrid_TarifArticle.AllowUserToResizeColumns = False
        Me.dGrid_TarifArticle.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(198, Byte), Integer))
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.White
        Me.dGrid_TarifArticle.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dGrid_TarifArticle.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dGrid_TarifArticle.AutoGenerateColumns = False
        Me.dGrid_TarifArticle.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_Libelle, Me.Col_MontantUnitHT, Me.Col_TauxTVA, Me.LibelleCompletTva, Me.Col_DtDebValidite, Me.Col_DtFinValidite, Me.colRemisable, Me.colCompteNumCompte, Me.colCompteReferenceComptaAnalytique, Me.IdentifiantTechnique, Me.colRythmeFacturationLibelle})
        Me.dGrid_TarifArticle.DataSource = Me.dBind_Tarif
        Me.dGrid_TarifArticle.DisableContextMenu = False
        Me.dGrid_TarifArticle.DisableTopLeftMenu = False
        Me.dGrid_TarifArticle.Location = New System.Drawing.Point(11, 33)
        Me.dGrid_TarifArticle.Name = "dGrid_TarifArticle"
        Me.dGrid_TarifArticle.ReadOnly = True
        Me.dGrid_TarifArticle.RowHeadersWidth = 20
        Me.dGrid_TarifArticle.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dGrid_TarifArticle.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dGrid_TarifArticle.Size = New System.Drawing.Size(962, 159)
        Me.dGrid_TarifArticle.TabIndex = 1
        '
        'Col_Libelle
        '
        Me.Col_Libelle.DataPropertyName = "Libelle"
        Me.Col_Libelle.HeaderText = "Libellé"
        Me.Col_Libelle.Name = "Col_Libelle"
        Me.Col_Libelle.ReadOnly = True
        Me.Col_Libelle.Width = 250
        '
        'Col_MontantUnitHT
        '
        Me.Col_MontantUnitHT.DataPropertyName = "MontantUnitHT"
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle7.Format = "C4"
        Me.Col_MontantUnitHT.DefaultCellStyle = DataGridViewCellStyle7
        Me.Col_MontantUnitHT.HeaderText = "Tarif HT"
        Me.Col_MontantUnitHT.Name = "Col_MontantUnitHT"
        Me.Col_MontantUnitHT.ReadOnly = True
        Me.Col_MontantUnitHT.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_MontantUnitHT.Width = 80
        '
        'Col_TauxTVA
        '
        Me.Col_TauxTVA.DataPropertyName = "TauxTva"
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle6.Format = "P2"
        Me.Col_TauxTVA.DefaultCellStyle = DataGridViewCellStyle6
        Me.Col_TauxTVA.HeaderText = "Tx. TVA"
        Me.Col_TauxTVA.Name = "Col_TauxTVA"
        Me.Col_TauxTVA.ReadOnly = True
        Me.Col_TauxTVA.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_TauxTVA.Width = 70
        '
        'LibelleCompletTva
        '
        Me.LibelleCompletTva.DataPropertyName = "LibelleCompletTva"
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.LibelleCompletTva.DefaultCellStyle = DataGridViewCellStyle8
        Me.LibelleCompletTva.HeaderText = "Sect. TVA"
        Me.LibelleCompletTva.Name = "LibelleCompletTva"
        Me.LibelleCompletTva.ReadOnly = True
        Me.LibelleCompletTva.Width = 200
        '
        'Col_DtDebValidite
        '
        Me.Col_DtDebValidite.DataPropertyName = "DateDebutValidite"
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Col_DtDebValidite.DefaultCellStyle = DataGridViewCellStyle2
        Me.Col_DtDebValidite.HeaderText = "Valide du"
        Me.Col_DtDebValidite.Name = "Col_DtDebValidite"
        Me.Col_DtDebValidite.ReadOnly = True
        Me.Col_DtDebValidite.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_DtDebValidite.Width = 90
        '
        'Col_DtFinValidite
        '
        Me.Col_DtFinValidite.DataPropertyName = "DateFinValidite"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Col_DtFinValidite.DefaultCellStyle = DataGridViewCellStyle3
        Me.Col_DtFinValidite.HeaderText = "jusqu'au"
        Me.Col_DtFinValidite.Name = "Col_DtFinValidite"
        Me.Col_DtFinValidite.ReadOnly = True
        Me.Col_DtFinValidite.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_DtFinValidite.Width = 90
        '
        'colRemisable
        '
        Me.colRemisable.DataPropertyName = "Remisable"
        Me.colRemisable.HeaderText = "Remis."
        Me.colRemisable.Name = "colRemisable"
        Me.colRemisable.ReadOnly = True
        Me.colRemisable.Width = 60
        '
        'colCompteNumCompte
        '
        Me.colCompteNumCompte.DataPropertyName = "NumeroCompteBudgetaire"
        Me.colCompteNumCompte.HeaderText = "Compte"
        Me.colCompteNumCompte.Name = "colCompteNumCompte"
        Me.colCompteNumCompte.ReadOnly = True
        Me.colCompteNumCompte.Width = 80
        '
        'colCompteReferenceComptaAnalytique
        '
        Me.colCompteReferenceComptaAnalytique.DataPropertyName = "NumeroCompteAnalytique"
        Me.colCompteReferenceComptaAnalytique.HeaderText = "Analyt."
        Me.colCompteReferenceComptaAnalytique.Name = "colCompteReferenceComptaAnalytique"
        Me.colCompteReferenceComptaAnalytique.ReadOnly = True
        '
        'IdentifiantTechnique
        '
        Me.IdentifiantTechnique.DataPropertyName = "IdentifiantTechnique"
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.IdentifiantTechnique.DefaultCellStyle = DataGridViewCellStyle4
        Me.IdentifiantTechnique.HeaderText = "Identifiant technique"
        Me.IdentifiantTechnique.Name = "IdentifiantTechnique"
        Me.IdentifiantTechnique.ReadOnly = True
        Me.IdentifiantTechnique.Width = 150
        '
        'colRythmeFacturationLibelle
        '
        Me.colRythmeFacturationLibelle.DataPropertyName = "RythmeFacturationLibelle"
        Me.colRythmeFacturationLibelle.HeaderText = "Rythme Fact."
        Me.colRythmeFacturationLibelle.Name = "colRythmeFacturationLibelle"
        Me.colRythmeFacturationLibelle.ReadOnly = True
        Me.colRythmeFacturationLibelle.ToolTipText = "Rythme de facturation"
        '
        'dBind_Tarif
        '
        Me.dBind_Tarif.AllowNew = False
        Me.dBind_Tarif.DataSource = GetType(Lordaren.Facturation.Objets.TarifArticle)
        '
        'Btn_NewTarif
        '
        Me.Btn_NewTarif.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Btn_NewTarif.Location = New System.Drawing.Point(11, 271)
        Me.Btn_NewTarif.Name = "Btn_NewTarif"
        Me.Btn_NewTarif.Size = New System.Drawing.Size(83, 26)
        Me.Btn_NewTarif.TabIndex = 2
        Me.Btn_NewTarif.Values.Image = CType(resources.GetObject("Btn_NewTarif.Values.Image"), System.Drawing.Image)
        Me.Btn_NewTarif.Values.Text = "Nouveau"
        '
        'Btn_EffacerTarif
        '
        Me.Btn_EffacerTarif.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Btn_EffacerTarif.Enabled = False
        Me.Btn_EffacerTarif.Location = New System.Drawing.Point(100, 271)
        Me.Btn_EffacerTarif.Name = "Btn_EffacerTarif"
        Me.Btn_EffacerTarif.Size = New System.Drawing.Size(94, 26)
        Me.Btn_EffacerTarif.TabIndex = 16
        Me.Btn_EffacerTarif.Values.Image = CType(resources.GetObject("Btn_EffacerTarif.Values.Image"), System.Drawing.Image)
        Me.Btn_EffacerTarif.Values.Text = "Réinitialiser"
        '
        'Btn_ModifierTarif
        '
        Me.Btn_ModifierTarif.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_ModifierTarif.Enabled = False
        Me.Btn_ModifierTarif.Location = New System.Drawing.Point(699, 271)
        Me.Btn_ModifierTarif.Name = "Btn_ModifierTarif"
        Me.Btn_ModifierTarif.Size = New System.Drawing.Size(134, 26)
        Me.Btn_ModifierTarif.TabIndex = 15
        Me.Btn_ModifierTarif.Values.Image = CType(resources.GetObject("Btn_ModifierTarif.Values.Image"), System.Drawing.Image)
        Me.Btn_ModifierTarif.Values.Text = "Modifier tarification"
        '
        'Btn_SupprimerTarif
        '
        Me.Btn_SupprimerTarif.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_SupprimerTarif.Enabled = False
        Me.Btn_SupprimerTarif.Location = New System.Drawing.Point(839, 271)
        Me.Btn_SupprimerTarif.Name = "Btn_SupprimerTarif"
        Me.Btn_SupprimerTarif.Size = New System.Drawing.Size(134, 26)
        Me.Btn_SupprimerTarif.TabIndex = 17
        Me.Btn_SupprimerTarif.Values.Image = CType(resources.GetObject("Btn_SupprimerTarif.Values.Image"), System.Drawing.Image)
        Me.Btn_SupprimerTarif.Values.Text = "Supprimer tarification"
        '
        'Btn_AjouterTarif
        '
        Me.Btn_AjouterTarif.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_AjouterTarif.Enabled = False
        Me.Btn_AjouterTarif.Location = New System.Drawing.Point(559, 271)
        Me.Btn_AjouterTarif.Name = "Btn_AjouterTarif"
        Me.Btn_AjouterTarif.Size = New System.Drawing.Size(134, 26)
        Me.Btn_AjouterTarif.TabIndex = 14
        Me.Btn_AjouterTarif.Values.Image = CType(resources.GetObject("Btn_AjouterTarif.Values.Image"), System.Drawing.Image)
        Me.Btn_AjouterTarif.Values.Text = "Ajouter tarification"
        '
        'Txt_MontantUnitHT
        '
        Me.Txt_MontantUnitHT.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Txt_MontantUnitHT.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Default
        Me.Txt_MontantUnitHT.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBind_ModifTarif, "MontantUnitHT", True))
        Me.Txt_MontantUnitHT.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_MontantUnitHT.LabelText = "Montant Unit HT"
        Me.Txt_MontantUnitHT.Location = New System.Drawing.Point(640, 198)
        Me.Txt_MontantUnitHT.MaxLength = 32767
        Me.Txt_MontantUnitHT.Name = "Txt_MontantUnitHT"
        Me.Txt_MontantUnitHT.Size = New System.Drawing.Size(161, 19)
        Me.Txt_MontantUnitHT.TabIndex = 4
        Me.Txt_MontantUnitHT.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.Txt_MontantUnitHT.TextBackColor = System.Drawing.Color.Empty
        '
        'dBind_ModifTarif
        '
        Me.dBind_ModifTarif.DataSource = GetType(Lordaren.Facturation.Objets.TarifArticle)
        '
        'Txt_TauxTVA
        '
        Me.Txt_TauxTVA.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Txt_TauxTVA.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Default
        Me.Txt_TauxTVA.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBind_ModifTarif, "TauxTva", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged, Nothing, "P1"))
        Me.Txt_TauxTVA.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_TauxTVA.LabelText = "Taux TVA"
        Me.Txt_TauxTVA.Location = New System.Drawing.Point(807, 199)
        Me.Txt_TauxTVA.MaxLength = 32767
        Me.Txt_TauxTVA.Name = "Txt_TauxTVA"
        Me.Txt_TauxTVA.Size = New System.Drawing.Size(101, 19)
        Me.Txt_TauxTVA.TabIndex = 5
        Me.Txt_TauxTVA.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.Txt_TauxTVA.TextBackColor = System.Drawing.Color.Empty
        Me.Txt_TauxTVA.TextEnabled = False
        '
        'Txt_Libelle
        '
        Me.Txt_Libelle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Txt_Libelle.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Default
        Me.Txt_Libelle.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBind_ModifTarif, "Libelle", True))
        Me.Txt_Libelle.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_Libelle.LabelText = "Libellé"
        Me.Txt_Libelle.Location = New System.Drawing.Point(11, 198)
        Me.Txt_Libelle.MaxLength = 50
        Me.Txt_Libelle.Name = "Txt_Libelle"
        Me.Txt_Libelle.Size = New System.Drawing.Size(623, 19)
        Me.Txt_Libelle.TabIndex = 3
        Me.Txt_Libelle.TextBackColor = System.Drawing.Color.Empty
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.Controls.Add(Me.KryptonGroup1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.KryptonSplitContainer1, 0, 1)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(6, 8)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 48.34906!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(996, 691)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'KryptonGroup1
        '
        Me.KryptonGroup1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.KryptonGroup1.Location = New System.Drawing.Point(3, 3)
        Me.KryptonGroup1.Name = "KryptonGroup1"
        '
        'KryptonGroup1.Panel
        '
        Me.KryptonGroup1.Panel.Controls.Add(Me.ctlOrg_Organisme)
        Me.KryptonGroup1.Panel.Controls.Add(Me.Btn_Imprimer)
        Me.KryptonGroup1.Panel.Controls.Add(Me.KryptonLabel1)
        Me.KryptonGroup1.Panel.Controls.Add(Me.Btn_Fermer)
        Me.KryptonGroup1.Size = New System.Drawing.Size(990, 74)
        Me.KryptonGroup1.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.KryptonGroup1.StateCommon.Border.Rounding = 7
        Me.KryptonGroup1.TabIndex = 0
        '
        'ctlOrg_Organisme
        '
        Me.ctlOrg_Organisme.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Default
        Me.ctlOrg_Organisme.Comptabilite = Nothing
        Me.ctlOrg_Organisme.DisplayMode = Lordaren.Winforms.Krypton.Controls.CtlOrganismeDisplayMode.LibelleCourt
        Me.ctlOrg_Organisme.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlOrg_Organisme.LoadMode = Lordaren.Winforms.Krypton.Controls.CtlOrganismeLoadMode.UtiliserContexteSecurite
        Me.ctlOrg_Organisme.Location = New System.Drawing.Point(9, 33)
        Me.ctlOrg_Organisme.Name = "ctlOrg_Organisme"
        Me.ctlOrg_Organisme.Organisme = Nothing
        Me.ctlOrg_Organisme.Size = New System.Drawing.Size(479, 18)
        Me.ctlOrg_Organisme.TabIndex = 1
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
        'KryptonSplitContainer1
        '
        Me.KryptonSplitContainer1.Cursor = System.Windows.Forms.Cursors.Default
        Me.KryptonSplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.KryptonSplitContainer1.Location = New System.Drawing.Point(3, 83)
        Me.KryptonSplitContainer1.Name = "KryptonSplitContainer1"
        Me.KryptonSplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'KryptonSplitContainer1.Panel1
        '
        Me.KryptonSplitContainer1.Panel1.Controls.Add(Me.KryptonSplitContainer2)
        '
        'KryptonSplitContainer1.Panel2
        '
        Me.KryptonSplitContainer1.Panel2.Controls.Add(Me.KryptonGroup2)
        Me.KryptonSplitContainer1.SeparatorStyle = ComponentFactory.Krypton.Toolkit.SeparatorStyle.HighProfile
        Me.KryptonSplitContainer1.Size = New System.Drawing.Size(990, 605)
        Me.KryptonSplitContainer1.SplitterDistance = 290
        Me.KryptonSplitContainer1.TabIndex = 1
        '
        'KryptonSplitContainer2
        '
        Me.KryptonSplitContainer2.Cursor = System.Windows.Forms.Cursors.Default
        Me.KryptonSplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.KryptonSplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.KryptonSplitContainer2.Name = "KryptonSplitContainer2"
        '
        'KryptonSplitContainer2.Panel1
        '
        Me.KryptonSplitContainer2.Panel1.Controls.Add(Me.KryptonGroup3)
        Me.KryptonSplitContainer2.Panel1MinSize = 360
        '
        'KryptonSplitContainer2.Panel2
        '
        Me.KryptonSplitContainer2.Panel2.Controls.Add(Me.KryptonGroup4)
        Me.KryptonSplitContainer2.Panel2MinSize = 360
        Me.KryptonSplitContainer2.SeparatorStyle = ComponentFactory.Krypton.Toolkit.SeparatorStyle.HighProfile
        Me.KryptonSplitContainer2.Size = New System.Drawing.Size(990, 290)
        Me.KryptonSplitContainer2.SplitterDistance = 448
        Me.KryptonSplitContainer2.TabIndex = 0
        '
        'KryptonGroup3
        '
        Me.KryptonGroup3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.KryptonGroup3.Location = New System.Drawing.Point(0, 0)
        Me.KryptonGroup3.Name = "KryptonGroup3"
        '
        'KryptonGroup3.Panel
        '
        Me.KryptonGroup3.Panel.Controls.Add(Me.btnReconduireTout)
        Me.KryptonGroup3.Panel.Controls.Add(Me.ckShowHiddenCategories)
        Me.KryptonGroup3.Panel.Controls.Add(Me.Btn_NewCategorie)
        Me.KryptonGroup3.Panel.Controls.Add(Me.KryptonLabel3)
        Me.KryptonGroup3.Panel.Controls.Add(Me.Btn_EffacerCategorie)
        Me.KryptonGroup3.Panel.Controls.Add(Me.dGrid_CategorieArticle)
        Me.KryptonGroup3.Panel.Controls.Add(Me.Btn_ModifierCategorie)
        Me.KryptonGroup3.Panel.Controls.Add(Me.Txt_IDCategorie)
        Me.KryptonGroup3.Panel.Controls.Add(Me.Btn_SupprimerCategorie)
        Me.KryptonGroup3.Panel.Controls.Add(Me.Txt_LibCategorie)
        Me.KryptonGroup3.Panel.Controls.Add(Me.Btn_AjouterCategorie)
        Me.KryptonGroup3.Size = New System.Drawing.Size(448, 290)
        Me.KryptonGroup3.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.KryptonGroup3.StateCommon.Border.Rounding = 7
        Me.KryptonGroup3.TabIndex = 0
        '
        'btnReconduireTout
        '
        Me.btnReconduireTout.Enabled = False
        Me.btnReconduireTout.Location = New System.Drawing.Point(6, 33)
        Me.btnReconduireTout.Name = "btnReconduireTout"
        Me.btnReconduireTout.Size = New System.Drawing.Size(418, 26)
        Me.btnReconduireTout.TabIndex = 9
        Me.btnReconduireTout.Values.Image = CType(resources.GetObject("btnReconduireTout.Values.Image"), System.Drawing.Image)
        Me.btnReconduireTout.Values.Text = "Reconduire toutes les tarifications actives pour cet organisme en année N+1"
        '
        'ckShowHiddenCategories
        '
        Me.ckShowHiddenCategories.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ckShowHiddenCategories.Location = New System.Drawing.Point(242, 7)
        Me.ckShowHiddenCategories.Name = "ckShowHiddenCategories"
        Me.ckShowHiddenCategories.Size = New System.Drawing.Size(182, 16)
        Me.ckShowHiddenCategories.TabIndex = 10
        Me.ckShowHiddenCategories.Values.Text = "Afficher les catégories inactives"
        '
        'Btn_NewCategorie
        '
        Me.Btn_NewCategorie.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Btn_NewCategorie.Location = New System.Drawing.Point(6, 222)
        Me.Btn_NewCategorie.Name = "Btn_NewCategorie"
        Me.Btn_NewCategorie.Size = New System.Drawing.Size(24, 26)
        Me.Btn_NewCategorie.TabIndex = 7
        Me.Btn_NewCategorie.Values.Image = CType(resources.GetObject("Btn_NewCategorie.Values.Image"), System.Drawing.Image)
        '
        'KryptonLabel3
        '
        Me.KryptonLabel3.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
        Me.KryptonLabel3.Location = New System.Drawing.Point(1, 3)
        Me.KryptonLabel3.Name = "KryptonLabel3"
        Me.KryptonLabel3.Size = New System.Drawing.Size(186, 24)
        Me.KryptonLabel3.TabIndex = 0
        Me.KryptonLabel3.Values.Text = "Catégorie de produits"
        '
        'Btn_EffacerCategorie
        '
        Me.Btn_EffacerCategorie.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_EffacerCategorie.Enabled = False
        Me.Btn_EffacerCategorie.Location = New System.Drawing.Point(401, 222)
        Me.Btn_EffacerCategorie.Name = "Btn_EffacerCategorie"
        Me.Btn_EffacerCategorie.Size = New System.Drawing.Size(24, 26)
        Me.Btn_EffacerCategorie.TabIndex = 8
        Me.Btn_EffacerCategorie.Values.Image = CType(resources.GetObject("Btn_EffacerCategorie.Values.Image"), System.Drawing.Image)
        '
        'dGrid_CategorieArticle
        '
        Me.dGrid_CategorieArticle.AllowUserToAddRows = False
        Me.dGrid_CategorieArticle.AllowUserToDeleteRows = False
        Me.dGrid_CategorieArticle.AllowUserToResizeColumns = False
        Me.dGrid_CategorieArticle.AllowUserToResizeRows = False
        DataGridViewCellStyle10.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle10.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(198, Byte), Integer))
        DataGridViewCellStyle10.SelectionForeColor = System.Drawing.Color.White
        Me.dGrid_CategorieArticle.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle10
        Me.dGrid_CategorieArticle.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dGrid_CategorieArticle.AutoGenerateColumns = False
        Me.dGrid_CategorieArticle.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_IDCategorie, Me.Col_LibCategorie})
        Me.dGrid_CategorieArticle.DataSource = Me.dBind_Categorie
        Me.dGrid_CategorieArticle.DisableContextMenu = False
        Me.dGrid_CategorieArticle.DisableTopLeftMenu = False
        Me.dGrid_CategorieArticle.Location = New System.Drawing.Point(8, 65)
        Me.dGrid_CategorieArticle.MultiSelect = False
        Me.dGrid_CategorieArticle.Name = "dGrid_CategorieArticle"
        Me.dGrid_CategorieArticle.ReadOnly = True
        Me.dGrid_CategorieArticle.RowHeadersWidth = 20
        Me.dGrid_CategorieArticle.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dGrid_CategorieArticle.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dGrid_CategorieArticle.Size = New System.Drawing.Size(417, 151)
        Me.dGrid_CategorieArticle.TabIndex = 1
        '
        'Col_IDCategorie
        '
        Me.Col_IDCategorie.DataPropertyName = "IdCategorie"
        Me.Col_IDCategorie.FillWeight = 60.0!
        Me.Col_IDCategorie.HeaderText = "Code"
        Me.Col_IDCategorie.Name = "Col_IDCategorie"
        Me.Col_IDCategorie.ReadOnly = True
        Me.Col_IDCategorie.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_IDCategorie.Width = 60
        '
        'Col_LibCategorie
        '
        Me.Col_LibCategorie.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Col_LibCategorie.DataPropertyName = "LibelleCategorie"
        Me.Col_LibCategorie.HeaderText = "Libellé"
        Me.Col_LibCategorie.Name = "Col_LibCategorie"
        Me.Col_LibCategorie.ReadOnly = True
        Me.Col_LibCategorie.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        '
        'dBind_Categorie
        '
        Me.dBind_Categorie.AllowNew = False
        Me.dBind_Categorie.DataSource = GetType(Lordaren.Facturation.Objets.CategorieArticle)
        '
        'Btn_ModifierCategorie
        '
        Me.Btn_ModifierCategorie.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Btn_ModifierCategorie.Enabled = False
        Me.Btn_ModifierCategorie.Location = New System.Drawing.Point(159, 253)
        Me.Btn_ModifierCategorie.Name = "Btn_ModifierCategorie"
        Me.Btn_ModifierCategorie.Size = New System.Drawing.Size(91, 26)
        Me.Btn_ModifierCategorie.TabIndex = 5
        Me.Btn_ModifierCategorie.Values.Image = CType(resources.GetObject("Btn_ModifierCategorie.Values.Image"), System.Drawing.Image)
        Me.Btn_ModifierCategorie.Values.Text = "Modifier cat."
        '
        'Txt_IDCategorie
        '
        Me.Txt_IDCategorie.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Txt_IDCategorie.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.Txt_IDCategorie.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBind_ModifCategorie, "IdCategorie", True))
        Me.Txt_IDCategorie.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_IDCategorie.Location = New System.Drawing.Point(34, 225)
        Me.Txt_IDCategorie.MaxLength = 5
        Me.Txt_IDCategorie.Name = "Txt_IDCategorie"
        Me.Txt_IDCategorie.ShowLabel = False
        Me.Txt_IDCategorie.Size = New System.Drawing.Size(58, 19)
        Me.Txt_IDCategorie.TabIndex = 2
        Me.Txt_IDCategorie.TextBackColor = System.Drawing.Color.Empty
        '
        'dBind_ModifCategorie
        '
        Me.dBind_ModifCategorie.DataSource = GetType(Lordaren.Facturation.Objets.CategorieArticle)
        '
        'Btn_SupprimerCategorie
        '
        Me.Btn_SupprimerCategorie.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_SupprimerCategorie.Enabled = False
        Me.Btn_SupprimerCategorie.Location = New System.Drawing.Point(320, 253)
        Me.Btn_SupprimerCategorie.Name = "Btn_SupprimerCategorie"
        Me.Btn_SupprimerCategorie.Size = New System.Drawing.Size(104, 26)
        Me.Btn_SupprimerCategorie.TabIndex = 6
        Me.Btn_SupprimerCategorie.Values.Image = CType(resources.GetObject("Btn_SupprimerCategorie.Values.Image"), System.Drawing.Image)
        Me.Btn_SupprimerCategorie.Values.Text = "Supprimer cat."
        '
        'Txt_LibCategorie
        '
        Me.Txt_LibCategorie.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Txt_LibCategorie.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBind_ModifCategorie, "LibelleCategorie", True))
        Me.Txt_LibCategorie.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_LibCategorie.Location = New System.Drawing.Point(92, 225)
        Me.Txt_LibCategorie.MaxLength = 30
        Me.Txt_LibCategorie.Name = "Txt_LibCategorie"
        Me.Txt_LibCategorie.ShowLabel = False
        Me.Txt_LibCategorie.Size = New System.Drawing.Size(298, 19)
        Me.Txt_LibCategorie.TabIndex = 3
        Me.Txt_LibCategorie.TextBackColor = System.Drawing.Color.Empty
        '
        'Btn_AjouterCategorie
        '
        Me.Btn_AjouterCategorie.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Btn_AjouterCategorie.Enabled = False
        Me.Btn_AjouterCategorie.Location = New System.Drawing.Point(6, 253)
        Me.Btn_AjouterCategorie.Name = "Btn_AjouterCategorie"
        Me.Btn_AjouterCategorie.Size = New System.Drawing.Size(86, 26)
        Me.Btn_AjouterCategorie.TabIndex = 4
        Me.Btn_AjouterCategorie.Values.Image = CType(resources.GetObject("Btn_AjouterCategorie.Values.Image"), System.Drawing.Image)
        Me.Btn_AjouterCategorie.Values.Text = "Ajouter cat."
        '
        'KryptonGroup4
        '
        Me.KryptonGroup4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.KryptonGroup4.Location = New System.Drawing.Point(0, 0)
        Me.KryptonGroup4.Name = "KryptonGroup4"
        '
        'KryptonGroup4.Panel
        '
        Me.KryptonGroup4.Panel.Controls.Add(Me.btnReconduireCategorie)
        Me.KryptonGroup4.Panel.Controls.Add(Me.ckShowHiddenReferences)
        Me.KryptonGroup4.Panel.Controls.Add(Me.txtRefFournisseur)
        Me.KryptonGroup4.Panel.Controls.Add(Me.cmbOffreService)
        Me.KryptonGroup4.Panel.Controls.Add(Me.ckEstArticleCotisation)
        Me.KryptonGroup4.Panel.Controls.Add(Me.txtCodeExterne)
        Me.KryptonGroup4.Panel.Controls.Add(Me.cmbTypeSpecial)
        Me.KryptonGroup4.Panel.Controls.Add(Me.Btn_NewReference)
        Me.KryptonGroup4.Panel.Controls.Add(Me.KryptonLabel4)
        Me.KryptonGroup4.Panel.Controls.Add(Me.Btn_EffacerReference)
        Me.KryptonGroup4.Panel.Controls.Add(Me.dGrid_ReferenceArticle)
        Me.KryptonGroup4.Panel.Controls.Add(Me.Btn_ModifierReference)
        Me.KryptonGroup4.Panel.Controls.Add(Me.Txt_LibReference)
        Me.KryptonGroup4.Panel.Controls.Add(Me.Btn_SupprimerReference)
        Me.KryptonGroup4.Panel.Controls.Add(Me.Txt_IDReference)
        Me.KryptonGroup4.Panel.Controls.Add(Me.Btn_AjouterReference)
        Me.KryptonGroup4.Size = New System.Drawing.Size(537, 290)
        Me.KryptonGroup4.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.KryptonGroup4.StateCommon.Border.Rounding = 7
        Me.KryptonGroup4.TabIndex = 0
        '
        'btnReconduireCategorie
        '
        Me.btnReconduireCategorie.Enabled = False
        Me.btnReconduireCategorie.Location = New System.Drawing.Point(5, 29)
        Me.btnReconduireCategorie.Name = "btnReconduireCategorie"
        Me.btnReconduireCategorie.Size = New System.Drawing.Size(375, 26)
        Me.btnReconduireCategorie.TabIndex = 14
        Me.btnReconduireCategorie.Values.Image = CType(resources.GetObject("btnReconduireCategorie.Values.Image"), System.Drawing.Image)
        Me.btnReconduireCategorie.Values.Text = "Reconduire les tarifications actives de cette catégorie en année N+1"
        '
        'ckShowHiddenReferences
        '
        Me.ckShowHiddenReferences.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ckShowHiddenReferences.Location = New System.Drawing.Point(371, 7)
        Me.ckShowHiddenReferences.Name = "ckShowHiddenReferences"
        Me.ckShowHiddenReferences.Size = New System.Drawing.Size(148, 16)
        Me.ckShowHiddenReferences.TabIndex = 15
        Me.ckShowHiddenReferences.Values.Text = "Afficher les types inactifs"
        '
        'txtRefFournisseur
        '
        Me.txtRefFournisseur.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtRefFournisseur.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Default
        Me.txtRefFournisseur.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBind_ModifReference, "ReferenceFournisseur", True))
        Me.txtRefFournisseur.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRefFournisseur.LabelText = "Ref. fournisseur"
        Me.txtRefFournisseur.Location = New System.Drawing.Point(185, 204)
        Me.txtRefFournisseur.MaxLength = 20
        Me.txtRefFournisseur.Name = "txtRefFournisseur"
        Me.txtRefFournisseur.Size = New System.Drawing.Size(242, 19)
        Me.txtRefFournisseur.TabIndex = 5
        Me.txtRefFournisseur.TextBackColor = System.Drawing.Color.Empty
        '
        'dBind_ModifReference
        '
        Me.dBind_ModifReference.DataSource = GetType(Lordaren.Facturation.Objets.ReferenceArticle)
        '
        'cmbOffreService
        '
        Me.cmbOffreService.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbOffreService.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Default
        Me.cmbOffreService.DataBindings.Add(New System.Windows.Forms.Binding("SelectedValue", Me.dBind_ModifReference, "CodeOffreService", True))
        Me.cmbOffreService.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbOffreService.Location = New System.Drawing.Point(65, 257)
        Me.cmbOffreService.Name = "cmbOffreService"
        Me.cmbOffreService.Size = New System.Drawing.Size(425, 18)
        Me.cmbOffreService.TabIndex = 8
        Me.cmbOffreService.Titre = "Offre de service"
        '
        'ckEstArticleCotisation
        '
        Me.ckEstArticleCotisation.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ckEstArticleCotisation.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.dBind_ModifReference, "EstArticleCotisation", True))
        Me.ckEstArticleCotisation.Location = New System.Drawing.Point(433, 204)
        Me.ckEstArticleCotisation.Name = "ckEstArticleCotisation"
        Me.ckEstArticleCotisation.Size = New System.Drawing.Size(90, 16)
        Me.ckEstArticleCotisation.TabIndex = 6
        Me.ckEstArticleCotisation.Values.Text = "Est util. cotis."
        '
        'txtCodeExterne
        '
        Me.txtCodeExterne.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCodeExterne.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Default
        Me.txtCodeExterne.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtCodeExterne.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBind_ModifReference, "CodeExterne", True))
        Me.txtCodeExterne.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCodeExterne.LabelText = "Code externe (pour liaison avec BELLEMEX)"
        Me.txtCodeExterne.Location = New System.Drawing.Point(5, 228)
        Me.txtCodeExterne.MaxLength = 100
        Me.txtCodeExterne.Name = "txtCodeExterne"
        Me.txtCodeExterne.Size = New System.Drawing.Size(514, 19)
        Me.txtCodeExterne.TabIndex = 7
        Me.txtCodeExterne.TextBackColor = System.Drawing.Color.Empty
        '
        'cmbTypeSpecial
        '
        Me.cmbTypeSpecial.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmbTypeSpecial.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Default
        Me.cmbTypeSpecial.DataBindings.Add(New System.Windows.Forms.Binding("SelectedValue", Me.dBind_ModifReference, "TypeSpecial", True))
        Me.cmbTypeSpecial.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbTypeSpecial.Location = New System.Drawing.Point(5, 204)
        Me.cmbTypeSpecial.Name = "cmbTypeSpecial"
        Me.cmbTypeSpecial.Size = New System.Drawing.Size(174, 18)
        Me.cmbTypeSpecial.TabIndex = 4
        Me.cmbTypeSpecial.Titre = "Type spécial"
        '
        'Btn_NewReference
        '
        Me.Btn_NewReference.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Btn_NewReference.Location = New System.Drawing.Point(5, 173)
        Me.Btn_NewReference.Name = "Btn_NewReference"
        Me.Btn_NewReference.Size = New System.Drawing.Size(24, 26)
        Me.Btn_NewReference.TabIndex = 12
        Me.Btn_NewReference.Values.Image = CType(resources.GetObject("Btn_NewReference.Values.Image"), System.Drawing.Image)
        '
        'KryptonLabel4
        '
        Me.KryptonLabel4.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
        Me.KryptonLabel4.Location = New System.Drawing.Point(3, 3)
        Me.KryptonLabel4.Name = "KryptonLabel4"
        Me.KryptonLabel4.Size = New System.Drawing.Size(257, 24)
        Me.KryptonLabel4.TabIndex = 0
        Me.KryptonLabel4.Values.Text = "Produit au sein de la catégorie"
        '
        'Btn_EffacerReference
        '
        Me.Btn_EffacerReference.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_EffacerReference.Enabled = False
        Me.Btn_EffacerReference.Location = New System.Drawing.Point(496, 173)
        Me.Btn_EffacerReference.Name = "Btn_EffacerReference"
        Me.Btn_EffacerReference.Size = New System.Drawing.Size(24, 26)
        Me.Btn_EffacerReference.TabIndex = 13
        Me.Btn_EffacerReference.Values.Image = CType(resources.GetObject("Btn_EffacerReference.Values.Image"), System.Drawing.Image)
        '
        'dGrid_ReferenceArticle
        '
        Me.dGrid_ReferenceArticle.AllowUserToAddRows = False
        Me.dGrid_ReferenceArticle.AllowUserToDeleteRows = False
        Me.dGrid_ReferenceArticle.AllowUserToResizeColumns = False
        Me.dGrid_ReferenceArticle.AllowUserToResizeRows = False
        DataGridViewCellStyle5.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(198, Byte), Integer))
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.Color.White
        Me.dGrid_ReferenceArticle.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle5
        Me.dGrid_ReferenceArticle.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dGrid_ReferenceArticle.AutoGenerateColumns = False
        Me.dGrid_ReferenceArticle.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colIDReference, Me.colLibReference, Me.colEstCVO, Me.colCodeExterne, Me.colEstArticleCotisation, Me.colOffreServiceIntitule, Me.colReferenceFournisseur})
        Me.dGrid_ReferenceArticle.DataSource = Me.dBind_Reference
        Me.dGrid_ReferenceArticle.DisableContextMenu = False
        Me.dGrid_ReferenceArticle.DisableTopLeftMenu = False
        Me.dGrid_ReferenceArticle.Location = New System.Drawing.Point(5, 65)
        Me.dGrid_ReferenceArticle.MultiSelect = False
        Me.dGrid_ReferenceArticle.Name = "dGrid_ReferenceArticle"
        Me.dGrid_ReferenceArticle.ReadOnly = True
        Me.dGrid_ReferenceArticle.RowHeadersWidth = 20
        Me.dGrid_ReferenceArticle.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dGrid_ReferenceArticle.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dGrid_ReferenceArticle.Size = New System.Drawing.Size(515, 105)
        Me.dGrid_ReferenceArticle.TabIndex = 1
        '
        'colIDReference
        '
        Me.colIDReference.DataPropertyName = "IdReference"
        Me.colIDReference.HeaderText = "Code"
        Me.colIDReference.Name = "colIDReference"
        Me.colIDReference.ReadOnly = True
        Me.colIDReference.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        '
        'colLibReference
        '
        Me.colLibReference.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colLibReference.DataPropertyName = "LibelleReference"
        Me.colLibReference.HeaderText = "Libellé"
        Me.colLibReference.Name = "colLibReference"
        Me.colLibReference.ReadOnly = True
        Me.colLibReference.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        '
        'colEstCVO
        '
        Me.colEstCVO.DataPropertyName = "TypeSpecial"
        Me.colEstCVO.HeaderText = "Type spécial"
        Me.colEstCVO.Name = "colEstCVO"
        Me.colEstCVO.ReadOnly = True
        Me.colEstCVO.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colEstCVO.Width = 80
        '
        'colCodeExterne
        '
        Me.colCodeExterne.DataPropertyName = "CodeExterne"
        Me.colCodeExterne.HeaderText = "Code externe"
        Me.colCodeExterne.Name = "colCodeExterne"
        Me.colCodeExterne.ReadOnly = True
        Me.colCodeExterne.Width = 150
        '
        'colEstArticleCotisation
        '
        Me.colEstArticleCotisation.DataPropertyName = "EstArticleCotisation"
        Me.colEstArticleCotisation.HeaderText = "Cot."
        Me.colEstArticleCotisation.Name = "colEstArticleCotisation"
        Me.colEstArticleCotisation.ReadOnly = True
        Me.colEstArticleCotisation.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.colEstArticleCotisation.Width = 30
        '
        'colOffreServiceIntitule
        '
        Me.colOffreServiceIntitule.DataPropertyName = "OffreServiceIntitule"
        Me.colOffreServiceIntitule.HeaderText = "Offre de service"
        Me.colOffreServiceIntitule.Name = "colOffreServiceIntitule"
        Me.colOffreServiceIntitule.ReadOnly = True
        Me.colOffreServiceIntitule.Width = 150
        '
        'colReferenceFournisseur
        '
        Me.colReferenceFournisseur.DataPropertyName = "ReferenceFournisseur"
        Me.colReferenceFournisseur.HeaderText = "Ref. fournisseur"
        Me.colReferenceFournisseur.Name = "colReferenceFournisseur"
        Me.colReferenceFournisseur.ReadOnly = True
        '
        'dBind_Reference
        '
        Me.dBind_Reference.AllowNew = False
        Me.dBind_Reference.DataSource = GetType(Lordaren.Facturation.Objets.ReferenceArticle)
        '
        'Btn_ModifierReference
        '
        Me.Btn_ModifierReference.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Btn_ModifierReference.Enabled = False
        Me.Btn_ModifierReference.Location = New System.Drawing.Point(35, 253)
        Me.Btn_ModifierReference.Name = "Btn_ModifierReference"
        Me.Btn_ModifierReference.Size = New System.Drawing.Size(24, 26)
        Me.Btn_ModifierReference.TabIndex = 10
        Me.Btn_ModifierReference.Values.Image = CType(resources.GetObject("Btn_ModifierReference.Values.Image"), System.Drawing.Image)
        Me.Btn_ModifierReference.Values.Text = ""
        '
        'Txt_LibReference
        '
        Me.Txt_LibReference.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Txt_LibReference.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBind_ModifReference, "LibelleReference", True))
        Me.Txt_LibReference.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_LibReference.Location = New System.Drawing.Point(124, 176)
        Me.Txt_LibReference.MaxLength = 50
        Me.Txt_LibReference.Name = "Txt_LibReference"
        Me.Txt_LibReference.ShowLabel = False
        Me.Txt_LibReference.Size = New System.Drawing.Size(366, 19)
        Me.Txt_LibReference.TabIndex = 3
        Me.Txt_LibReference.TextBackColor = System.Drawing.Color.Empty
        '
        'Btn_SupprimerReference
        '
        Me.Btn_SupprimerReference.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_SupprimerReference.Enabled = False
        Me.Btn_SupprimerReference.Location = New System.Drawing.Point(496, 253)
        Me.Btn_SupprimerReference.Name = "Btn_SupprimerReference"
        Me.Btn_SupprimerReference.Size = New System.Drawing.Size(23, 26)
        Me.Btn_SupprimerReference.TabIndex = 11
        Me.Btn_SupprimerReference.Values.Image = CType(resources.GetObject("Btn_SupprimerReference.Values.Image"), System.Drawing.Image)
        Me.Btn_SupprimerReference.Values.Text = ""
        '
        'Txt_IDReference
        '
        Me.Txt_IDReference.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Txt_IDReference.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.Txt_IDReference.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBind_ModifReference, "IdReference", True))
        Me.Txt_IDReference.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_IDReference.Location = New System.Drawing.Point(34, 176)
        Me.Txt_IDReference.MaxLength = 10
        Me.Txt_IDReference.Name = "Txt_IDReference"
        Me.Txt_IDReference.ShowLabel = False
        Me.Txt_IDReference.Size = New System.Drawing.Size(91, 19)
        Me.Txt_IDReference.TabIndex = 2
        Me.Txt_IDReference.TextBackColor = System.Drawing.Color.Empty
        '
        'Btn_AjouterReference
        '
        Me.Btn_AjouterReference.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Btn_AjouterReference.Enabled = False
        Me.Btn_AjouterReference.Location = New System.Drawing.Point(5, 253)
        Me.Btn_AjouterReference.Name = "Btn_AjouterReference"
        Me.Btn_AjouterReference.Size = New System.Drawing.Size(24, 26)
        Me.Btn_AjouterReference.TabIndex = 9
        Me.Btn_AjouterReference.Values.Image = CType(resources.GetObject("Btn_AjouterReference.Values.Image"), System.Drawing.Image)
        Me.Btn_AjouterReference.Values.Text = ""
        '
        'KryptonGroup2
        '
        Me.KryptonGroup2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.KryptonGroup2.Location = New System.Drawing.Point(0, 0)
        Me.KryptonGroup2.Name = "KryptonGroup2"
        '
        'KryptonGroup2.Panel
        '
        Me.KryptonGroup2.Panel.Controls.Add(Me.btnReconduireTarif)
        Me.KryptonGroup2.Panel.Controls.Add(Me.btnLinkBellemex)
        Me.KryptonGroup2.Panel.Controls.Add(Me.cmbRythmeFacturation)
        Me.KryptonGroup2.Panel.Controls.Add(Me.cmbSecteurTva)
        Me.KryptonGroup2.Panel.Controls.Add(Me.cmbSectionAnalytique)
        Me.KryptonGroup2.Panel.Controls.Add(Me.cmbCompteBugetaire)
        Me.KryptonGroup2.Panel.Controls.Add(Me.ckEstRemisable)
        Me.KryptonGroup2.Panel.Controls.Add(Me.lblIdTarif)
        Me.KryptonGroup2.Panel.Controls.Add(Me.DtPick_DtFinValidite)
        Me.KryptonGroup2.Panel.Controls.Add(Me.DtPick_DtDebValidite)
        Me.KryptonGroup2.Panel.Controls.Add(Me.KryptonLabel2)
        Me.KryptonGroup2.Panel.Controls.Add(Me.dGrid_TarifArticle)
        Me.KryptonGroup2.Panel.Controls.Add(Me.Btn_NewTarif)
        Me.KryptonGroup2.Panel.Controls.Add(Me.Txt_Libelle)
        Me.KryptonGroup2.Panel.Controls.Add(Me.Btn_EffacerTarif)
        Me.KryptonGroup2.Panel.Controls.Add(Me.Txt_TauxTVA)
        Me.KryptonGroup2.Panel.Controls.Add(Me.Btn_ModifierTarif)
        Me.KryptonGroup2.Panel.Controls.Add(Me.Txt_MontantUnitHT)
        Me.KryptonGroup2.Panel.Controls.Add(Me.Btn_SupprimerTarif)
        Me.KryptonGroup2.Panel.Controls.Add(Me.Btn_AjouterTarif)
        Me.KryptonGroup2.Size = New System.Drawing.Size(990, 310)
        Me.KryptonGroup2.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.KryptonGroup2.StateCommon.Border.Rounding = 7
        Me.KryptonGroup2.TabIndex = 0
        '
        'btnReconduireTarif
        '
        Me.btnReconduireTarif.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnReconduireTarif.Enabled = False
        Me.btnReconduireTarif.Location = New System.Drawing.Point(612, 3)
        Me.btnReconduireTarif.Name = "btnReconduireTarif"
        Me.btnReconduireTarif.Size = New System.Drawing.Size(221, 26)
        Me.btnReconduireTarif.TabIndex = 19
        Me.btnReconduireTarif.Values.Image = CType(resources.GetObject("btnReconduireTarif.Values.Image"), System.Drawing.Image)
        Me.btnReconduireTarif.Values.Text = "Reconduire tarification en année N+1"
        '
        'btnLinkBellemex
        '
        Me.btnLinkBellemex.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnLinkBellemex.Enabled = False
        Me.btnLinkBellemex.Location = New System.Drawing.Point(839, 3)
        Me.btnLinkBellemex.Name = "btnLinkBellemex"
        Me.btnLinkBellemex.Size = New System.Drawing.Size(134, 26)
        Me.btnLinkBellemex.TabIndex = 18
        Me.btnLinkBellemex.Values.Image = CType(resources.GetObject("btnLinkBellemex.Values.Image"), System.Drawing.Image)
        Me.btnLinkBellemex.Values.Text = "Voir la fiche Bellemex"
        '
        'cmbRythmeFacturation
        '
        Me.cmbRythmeFacturation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbRythmeFacturation.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Default
        Me.cmbRythmeFacturation.DataBindings.Add(New System.Windows.Forms.Binding("SelectedValue", Me.dBind_ModifTarif, "RythmeFacturation", True))
        Me.cmbRythmeFacturation.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbRythmeFacturation.Location = New System.Drawing.Point(590, 224)
        Me.cmbRythmeFacturation.Name = "cmbRythmeFacturation"
        Me.cmbRythmeFacturation.Size = New System.Drawing.Size(382, 18)
        Me.cmbRythmeFacturation.TabIndex = 11
        Me.cmbRythmeFacturation.Titre = "Rythme fact."
        '
        'cmbSecteurTva
        '
        Me.cmbSecteurTva.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmbSecteurTva.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Default
        Me.cmbSecteurTva.DataBindings.Add(New System.Windows.Forms.Binding("SelectedValue", Me.dBind_ModifTarif, "CodeIdSecteurTva", True))
        Me.cmbSecteurTva.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbSecteurTva.Location = New System.Drawing.Point(360, 224)
        Me.cmbSecteurTva.Name = "cmbSecteurTva"
        Me.cmbSecteurTva.Size = New System.Drawing.Size(224, 18)
        Me.cmbSecteurTva.TabIndex = 10
        Me.cmbSecteurTva.Titre = "Secteur TVA"
        '
        'cmbSectionAnalytique
        '
        Me.cmbSectionAnalytique.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbSectionAnalytique.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Default
        Me.cmbSectionAnalytique.DataBindings.Add(New System.Windows.Forms.Binding("SelectedValue", Me.dBind_ModifTarif, "CodeCompteAnalytique", True))
        Me.cmbSectionAnalytique.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbSectionAnalytique.Location = New System.Drawing.Point(399, 247)
        Me.cmbSectionAnalytique.Name = "cmbSectionAnalytique"
        Me.cmbSectionAnalytique.Size = New System.Drawing.Size(573, 18)
        Me.cmbSectionAnalytique.TabIndex = 13
        Me.cmbSectionAnalytique.Titre = "Section analytique"
        '
        'cmbCompteBugetaire
        '
        Me.cmbCompteBugetaire.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmbCompteBugetaire.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Default
        Me.cmbCompteBugetaire.DataBindings.Add(New System.Windows.Forms.Binding("SelectedValue", Me.dBind_ModifTarif, "CodeCompteBudgetaire", True))
        Me.cmbCompteBugetaire.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbCompteBugetaire.Location = New System.Drawing.Point(11, 247)
        Me.cmbCompteBugetaire.Name = "cmbCompteBugetaire"
        Me.cmbCompteBugetaire.Size = New System.Drawing.Size(383, 18)
        Me.cmbCompteBugetaire.TabIndex = 12
        Me.cmbCompteBugetaire.Titre = "Compte budgétaire"
        '
        'ckEstRemisable
        '
        Me.ckEstRemisable.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ckEstRemisable.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.dBind_ModifTarif, "Remisable", True))
        Me.ckEstRemisable.Location = New System.Drawing.Point(262, 224)
        Me.ckEstRemisable.Name = "ckEstRemisable"
        Me.ckEstRemisable.Size = New System.Drawing.Size(92, 16)
        Me.ckEstRemisable.TabIndex = 9
        Me.ckEstRemisable.Values.Text = "Est remisable"
        '
        'lblIdTarif
        '
        Me.lblIdTarif.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblIdTarif.Location = New System.Drawing.Point(927, 199)
        Me.lblIdTarif.Name = "lblIdTarif"
        Me.lblIdTarif.Size = New System.Drawing.Size(45, 16)
        Me.lblIdTarif.TabIndex = 6
        Me.lblIdTarif.Values.Text = "ID : {0}"
        '
        'DtPick_DtFinValidite
        '
        Me.DtPick_DtFinValidite.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DtPick_DtFinValidite.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Default
        Me.DtPick_DtFinValidite.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBind_ModifTarif, "DateFinValidite", True))
        Me.DtPick_DtFinValidite.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DtPick_DtFinValidite.LabelText = "au"
        Me.DtPick_DtFinValidite.Location = New System.Drawing.Point(154, 223)
        Me.DtPick_DtFinValidite.MaxDate = New Date(9998, 12, 31, 0, 0, 0, 0)
        Me.DtPick_DtFinValidite.MinDate = New Date(1753, 1, 1, 0, 0, 0, 0)
        Me.DtPick_DtFinValidite.Name = "DtPick_DtFinValidite"
        Me.DtPick_DtFinValidite.Size = New System.Drawing.Size(102, 18)
        Me.DtPick_DtFinValidite.TabIndex = 8
        '
        'DtPick_DtDebValidite
        '
        Me.DtPick_DtDebValidite.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DtPick_DtDebValidite.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Default
        Me.DtPick_DtDebValidite.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBind_ModifTarif, "DateDebutValidite", True))
        Me.DtPick_DtDebValidite.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DtPick_DtDebValidite.LabelText = "Valide du"
        Me.DtPick_DtDebValidite.Location = New System.Drawing.Point(11, 223)
        Me.DtPick_DtDebValidite.MaxDate = New Date(9998, 12, 31, 0, 0, 0, 0)
        Me.DtPick_DtDebValidite.MinDate = New Date(1753, 1, 1, 0, 0, 0, 0)
        Me.DtPick_DtDebValidite.Name = "DtPick_DtDebValidite"
        Me.DtPick_DtDebValidite.Size = New System.Drawing.Size(137, 18)
        Me.DtPick_DtDebValidite.TabIndex = 7
        '
        'KryptonLabel2
        '
        Me.KryptonLabel2.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
        Me.KryptonLabel2.Location = New System.Drawing.Point(3, 3)
        Me.KryptonLabel2.Name = "KryptonLabel2"
        Me.KryptonLabel2.Size = New System.Drawing.Size(401, 24)
        Me.KryptonLabel2.TabIndex = 0
        Me.KryptonLabel2.Values.Text = "Liste des tarifications pour le produit sélectionné"
        '
        'ParamTarif
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1008, 729)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(768, 576)
        Me.Name = "ParamTarif"
        Me.ShowStatusStrip = True
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "Facturation - Paramètres - Tarifs"
        Me.Controls.SetChildIndex(Me.TableLayoutPanel1, 0)
        CType(Me.dGrid_TarifArticle, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dBind_Tarif, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Txt_MontantUnitHT, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dBind_ModifTarif, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Txt_TauxTVA, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Txt_Libelle, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup1.Panel.ResumeLayout(False)
        Me.KryptonGroup1.Panel.PerformLayout()
        CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup1.ResumeLayout(False)
        CType(Me.ctlOrg_Organisme, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.KryptonSplitContainer1.Panel1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonSplitContainer1.Panel1.ResumeLayout(False)
        CType(Me.KryptonSplitContainer1.Panel2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonSplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.KryptonSplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonSplitContainer1.ResumeLayout(False)
        CType(Me.KryptonSplitContainer2.Panel1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonSplitContainer2.Panel1.ResumeLayout(False)
        CType(Me.KryptonSplitContainer2.Panel2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonSplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.KryptonSplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonSplitContainer2.ResumeLayout(False)
        CType(Me.KryptonGroup3.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup3.Panel.ResumeLayout(False)
        Me.KryptonGroup3.Panel.PerformLayout()
        CType(Me.KryptonGroup3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup3.ResumeLayout(False)
        CType(Me.dGrid_CategorieArticle, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dBind_Categorie, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Txt_IDCategorie, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dBind_ModifCategorie, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Txt_LibCategorie, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.KryptonGroup4.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup4.Panel.ResumeLayout(False)
        Me.KryptonGroup4.Panel.PerformLayout()
        CType(Me.KryptonGroup4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup4.ResumeLayout(False)
        CType(Me.txtRefFournisseur, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dBind_ModifReference, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbOffreService, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtCodeExterne, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbTypeSpecial, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dGrid_ReferenceArticle, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dBind_Reference, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Txt_LibReference, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Txt_IDReference, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup2.Panel.ResumeLayout(False)
        Me.KryptonGroup2.Panel.PerformLayout()
        CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup2.ResumeLayout(False)
        CType(Me.cmbRythmeFacturation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbSecteurTva, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbSectionAnalytique, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbCompteBugetaire, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DtPick_DtFinValidite, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DtPick_DtDebValidite, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
