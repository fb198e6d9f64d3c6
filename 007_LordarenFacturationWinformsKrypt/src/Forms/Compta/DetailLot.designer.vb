Namespace Forms.Compta
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DetailLot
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
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DetailLot))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle18 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle19 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle20 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.Btn_Fermer = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.Btn_ViewDetail = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.dGrid_Factures = New GallaTor.Winforms.Krypton.Controls.DataGridView
        Me.colSelected = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.Col_LibelleNumeroOrdre = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Col_LibelleAnnee = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Col_LibelleTypePrestation = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colNumeroReferenceCommande = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colLibelleCommandeBellemexTotalTtc = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Col_EditFormGrid_NumCheptel = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Col_EditFormGrid_Nom = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Col_EditFormGrid_Commune = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Col_TotalTtc = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Col_LibelleNumeroTitre = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Col_DateTitre = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.LotCdeReferenceExterne = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dBindFactures = New System.Windows.Forms.BindingSource(Me.components)
        Me.grpFactures = New ComponentFactory.Krypton.Toolkit.KryptonGroup
        Me.btnRetirerFacture = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.btnLinkCdeBellemex = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.txtNbFactMaxToSelect = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox
        Me.ctlMultiSelect = New GallaTor.Winforms.Krypton.Controls.MultiSelect
        Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.grpBilan = New ComponentFactory.Krypton.Toolkit.KryptonGroup
        Me.KryptonLabel2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.dGridTarifications = New GallaTor.Winforms.Krypton.Controls.DataGridView
        Me.NombreCotisations = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.NombreTotal = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.TarifArticleLibelle = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.MontantUnitHT = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.TotalHT = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.TauxTva = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.TotalTva = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.TotalTtc = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dbindTarifications = New System.Windows.Forms.BindingSource(Me.components)
        Me.txtTvaCollectee = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox
        Me.DataGridView1 = New GallaTor.Winforms.Krypton.Controls.DataGridView
        Me.NumeroCompteBudgetaire = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.SommeHT = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dBindImputationsComptables = New System.Windows.Forms.BindingSource(Me.components)
        Me.KryptonSplitContainer1 = New ComponentFactory.Krypton.Toolkit.KryptonSplitContainer
        Me.KryptonSplitContainer2 = New ComponentFactory.Krypton.Toolkit.KryptonSplitContainer
        Me.KryptonGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonGroup
        Me.txtTotalHT = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox
        CType(Me.dGrid_Factures, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dBindFactures, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpFactures, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpFactures.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpFactures.Panel.SuspendLayout()
        Me.grpFactures.SuspendLayout()
        CType(Me.txtNbFactMaxToSelect, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ctlMultiSelect, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpBilan, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpBilan.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpBilan.Panel.SuspendLayout()
        Me.grpBilan.SuspendLayout()
        CType(Me.dGridTarifications, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dbindTarifications, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtTvaCollectee, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dBindImputationsComptables, System.ComponentModel.ISupportInitialize).BeginInit()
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
        CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonGroup1.Panel.SuspendLayout()
        Me.KryptonGroup1.SuspendLayout()
        CType(Me.txtTotalHT, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Btn_Fermer
        '
        Me.Btn_Fermer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Fermer.Location = New System.Drawing.Point(824, 217)
        Me.Btn_Fermer.Name = "Btn_Fermer"
        Me.Btn_Fermer.Size = New System.Drawing.Size(70, 27)
        Me.Btn_Fermer.TabIndex = 1
        Me.Btn_Fermer.Values.Image = CType(resources.GetObject("Btn_Fermer.Values.Image"), System.Drawing.Image)
        Me.Btn_Fermer.Values.Text = "Fermer"
        '
        'Btn_ViewDetail
        '
        Me.Btn_ViewDetail.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_ViewDetail.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btn_ViewDetail.Location = New System.Drawing.Point(604, 217)
        Me.Btn_ViewDetail.Name = "Btn_ViewDetail"
        Me.Btn_ViewDetail.Size = New System.Drawing.Size(214, 27)
        Me.Btn_ViewDetail.TabIndex = 22
        Me.Btn_ViewDetail.Values.Image = CType(resources.GetObject("Btn_ViewDetail.Values.Image"), System.Drawing.Image)
        Me.Btn_ViewDetail.Values.Text = "Visualiser la facture sélectionnée"
        '
        'dGrid_Factures
        '
        Me.dGrid_Factures.AllowUserToAddRows = False
        Me.dGrid_Factures.AllowUserToDeleteRows = False
        Me.dGrid_Factures.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(198, Byte), Integer))
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.White
        Me.dGrid_Factures.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dGrid_Factures.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dGrid_Factures.AutoGenerateColumns = False
        Me.dGrid_Factures.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colSelected, Me.Col_LibelleNumeroOrdre, Me.Col_LibelleAnnee, Me.Col_LibelleTypePrestation, Me.colNumeroReferenceCommande, Me.colLibelleCommandeBellemexTotalTtc, Me.Col_EditFormGrid_NumCheptel, Me.Col_EditFormGrid_Nom, Me.Col_EditFormGrid_Commune, Me.Col_TotalTtc, Me.Col_LibelleNumeroTitre, Me.Col_DateTitre, Me.LotCdeReferenceExterne})
        Me.dGrid_Factures.DataSource = Me.dBindFactures
        Me.dGrid_Factures.DisableContextMenu = False
        Me.dGrid_Factures.DisableTopLeftMenu = False
        Me.dGrid_Factures.Location = New System.Drawing.Point(10, 33)
        Me.dGrid_Factures.Name = "dGrid_Factures"
        Me.dGrid_Factures.RowHeadersWidth = 20
        Me.dGrid_Factures.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dGrid_Factures.Size = New System.Drawing.Size(884, 178)
        Me.dGrid_Factures.TabIndex = 0
        '
        'colSelected
        '
        Me.colSelected.DataPropertyName = "Selected"
        Me.colSelected.FillWeight = 20.0!
        Me.colSelected.HeaderText = "*"
        Me.colSelected.Name = "colSelected"
        Me.colSelected.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.colSelected.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.colSelected.Width = 20
        '
        'Col_LibelleNumeroOrdre
        '
        Me.Col_LibelleNumeroOrdre.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.Col_LibelleNumeroOrdre.DataPropertyName = "LibelleNumeroOrdre"
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Col_LibelleNumeroOrdre.DefaultCellStyle = DataGridViewCellStyle2
        Me.Col_LibelleNumeroOrdre.FillWeight = 50.0!
        Me.Col_LibelleNumeroOrdre.HeaderText = "N°"
        Me.Col_LibelleNumeroOrdre.Name = "Col_LibelleNumeroOrdre"
        Me.Col_LibelleNumeroOrdre.ReadOnly = True
        Me.Col_LibelleNumeroOrdre.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_LibelleNumeroOrdre.Width = 48
        '
        'Col_LibelleAnnee
        '
        Me.Col_LibelleAnnee.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.Col_LibelleAnnee.DataPropertyName = "LibelleAnnee"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Col_LibelleAnnee.DefaultCellStyle = DataGridViewCellStyle3
        Me.Col_LibelleAnnee.FillWeight = 40.0!
        Me.Col_LibelleAnnee.HeaderText = "An."
        Me.Col_LibelleAnnee.Name = "Col_LibelleAnnee"
        Me.Col_LibelleAnnee.ReadOnly = True
        Me.Col_LibelleAnnee.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_LibelleAnnee.Width = 52
        '
        'Col_LibelleTypePrestation
        '
        Me.Col_LibelleTypePrestation.DataPropertyName = "LibelleTypePrestation"
        Me.Col_LibelleTypePrestation.FillWeight = 110.0!
        Me.Col_LibelleTypePrestation.HeaderText = "Type prestation"
        Me.Col_LibelleTypePrestation.Name = "Col_LibelleTypePrestation"
        Me.Col_LibelleTypePrestation.ReadOnly = True
        Me.Col_LibelleTypePrestation.Width = 110
        '
        'colNumeroReferenceCommande
        '
        Me.colNumeroReferenceCommande.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colNumeroReferenceCommande.DataPropertyName = "NumeroReferenceCommande"
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.colNumeroReferenceCommande.DefaultCellStyle = DataGridViewCellStyle4
        Me.colNumeroReferenceCommande.HeaderText = "N° Cde Bellemex"
        Me.colNumeroReferenceCommande.Name = "colNumeroReferenceCommande"
        Me.colNumeroReferenceCommande.ReadOnly = True
        Me.colNumeroReferenceCommande.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.colNumeroReferenceCommande.Width = 107
        '
        'colLibelleCommandeBellemexTotalTtc
        '
        Me.colLibelleCommandeBellemexTotalTtc.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colLibelleCommandeBellemexTotalTtc.DataPropertyName = "LibelleCommandeBellemexTotalTtc"
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.colLibelleCommandeBellemexTotalTtc.DefaultCellStyle = DataGridViewCellStyle5
        Me.colLibelleCommandeBellemexTotalTtc.FillWeight = 60.0!
        Me.colLibelleCommandeBellemexTotalTtc.HeaderText = "Total Oct."
        Me.colLibelleCommandeBellemexTotalTtc.Name = "colLibelleCommandeBellemexTotalTtc"
        Me.colLibelleCommandeBellemexTotalTtc.ReadOnly = True
        Me.colLibelleCommandeBellemexTotalTtc.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.colLibelleCommandeBellemexTotalTtc.ToolTipText = "Total TTC de la commande BELLEMEX"
        Me.colLibelleCommandeBellemexTotalTtc.Width = 83
        '
        'Col_EditFormGrid_NumCheptel
        '
        Me.Col_EditFormGrid_NumCheptel.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.Col_EditFormGrid_NumCheptel.DataPropertyName = "IdentifiantTiers"
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Col_EditFormGrid_NumCheptel.DefaultCellStyle = DataGridViewCellStyle6
        Me.Col_EditFormGrid_NumCheptel.FillWeight = 80.0!
        Me.Col_EditFormGrid_NumCheptel.HeaderText = "N° tiers"
        Me.Col_EditFormGrid_NumCheptel.Name = "Col_EditFormGrid_NumCheptel"
        Me.Col_EditFormGrid_NumCheptel.ReadOnly = True
        Me.Col_EditFormGrid_NumCheptel.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_EditFormGrid_NumCheptel.Width = 70
        '
        'Col_EditFormGrid_Nom
        '
        Me.Col_EditFormGrid_Nom.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.Col_EditFormGrid_Nom.DataPropertyName = "DenominationTiers"
        Me.Col_EditFormGrid_Nom.FillWeight = 170.0!
        Me.Col_EditFormGrid_Nom.HeaderText = "Nom"
        Me.Col_EditFormGrid_Nom.Name = "Col_EditFormGrid_Nom"
        Me.Col_EditFormGrid_Nom.ReadOnly = True
        Me.Col_EditFormGrid_Nom.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_EditFormGrid_Nom.Width = 58
        '
        'Col_EditFormGrid_Commune
        '
        Me.Col_EditFormGrid_Commune.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.Col_EditFormGrid_Commune.DataPropertyName = "CommuneTiers"
        Me.Col_EditFormGrid_Commune.HeaderText = "Commune"
        Me.Col_EditFormGrid_Commune.Name = "Col_EditFormGrid_Commune"
        Me.Col_EditFormGrid_Commune.ReadOnly = True
        Me.Col_EditFormGrid_Commune.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_EditFormGrid_Commune.Width = 83
        '
        'Col_TotalTtc
        '
        Me.Col_TotalTtc.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.Col_TotalTtc.DataPropertyName = "LibelleTotalTtc"
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Col_TotalTtc.DefaultCellStyle = DataGridViewCellStyle7
        Me.Col_TotalTtc.FillWeight = 60.0!
        Me.Col_TotalTtc.HeaderText = "Total"
        Me.Col_TotalTtc.Name = "Col_TotalTtc"
        Me.Col_TotalTtc.ReadOnly = True
        Me.Col_TotalTtc.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_TotalTtc.Width = 60
        '
        'Col_LibelleNumeroTitre
        '
        Me.Col_LibelleNumeroTitre.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.Col_LibelleNumeroTitre.DataPropertyName = "LibelleNumeroTitre"
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Col_LibelleNumeroTitre.DefaultCellStyle = DataGridViewCellStyle8
        Me.Col_LibelleNumeroTitre.FillWeight = 60.0!
        Me.Col_LibelleNumeroTitre.HeaderText = "N° tit."
        Me.Col_LibelleNumeroTitre.Name = "Col_LibelleNumeroTitre"
        Me.Col_LibelleNumeroTitre.ReadOnly = True
        Me.Col_LibelleNumeroTitre.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_LibelleNumeroTitre.Width = 62
        '
        'Col_DateTitre
        '
        Me.Col_DateTitre.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.Col_DateTitre.DataPropertyName = "DateTitre"
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Col_DateTitre.DefaultCellStyle = DataGridViewCellStyle9
        Me.Col_DateTitre.FillWeight = 80.0!
        Me.Col_DateTitre.HeaderText = "Dt. titre"
        Me.Col_DateTitre.Name = "Col_DateTitre"
        Me.Col_DateTitre.ReadOnly = True
        Me.Col_DateTitre.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_DateTitre.Width = 70
        '
        'LotCdeReferenceExterne
        '
        Me.LotCdeReferenceExterne.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.LotCdeReferenceExterne.DataPropertyName = "LotCdeReferenceExterne"
        Me.LotCdeReferenceExterne.HeaderText = "Info. Lot Commande"
        Me.LotCdeReferenceExterne.Name = "LotCdeReferenceExterne"
        Me.LotCdeReferenceExterne.ReadOnly = True
        Me.LotCdeReferenceExterne.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.LotCdeReferenceExterne.Width = 131
        '
        'dBindFactures
        '
        Me.dBindFactures.AllowNew = False
        Me.dBindFactures.DataSource = GetType(Lordaren.Facturation.Objets.Facture)
        '
        'grpFactures
        '
        Me.grpFactures.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpFactures.Location = New System.Drawing.Point(0, 0)
        Me.grpFactures.Name = "grpFactures"
        '
        'grpFactures.Panel
        '
        Me.grpFactures.Panel.Controls.Add(Me.btnRetirerFacture)
        Me.grpFactures.Panel.Controls.Add(Me.btnLinkCdeBellemex)
        Me.grpFactures.Panel.Controls.Add(Me.txtNbFactMaxToSelect)
        Me.grpFactures.Panel.Controls.Add(Me.ctlMultiSelect)
        Me.grpFactures.Panel.Controls.Add(Me.KryptonLabel1)
        Me.grpFactures.Panel.Controls.Add(Me.Btn_Fermer)
        Me.grpFactures.Panel.Controls.Add(Me.Btn_ViewDetail)
        Me.grpFactures.Panel.Controls.Add(Me.dGrid_Factures)
        Me.grpFactures.Size = New System.Drawing.Size(907, 258)
        Me.grpFactures.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.grpFactures.StateCommon.Border.Rounding = 7
        Me.grpFactures.TabIndex = 3
        '
        'btnRetirerFacture
        '
        Me.btnRetirerFacture.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRetirerFacture.Enabled = False
        Me.btnRetirerFacture.Location = New System.Drawing.Point(678, 3)
        Me.btnRetirerFacture.Name = "btnRetirerFacture"
        Me.btnRetirerFacture.Size = New System.Drawing.Size(216, 26)
        Me.btnRetirerFacture.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.btnRetirerFacture.StateCommon.Content.ShortText.MultiLineH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.btnRetirerFacture.TabIndex = 18
        Me.btnRetirerFacture.Values.Image = CType(resources.GetObject("btnRetirerFacture.Values.Image"), System.Drawing.Image)
        Me.btnRetirerFacture.Values.Text = "Retirer la facture sélectionnée du lot"
        '
        'btnLinkCdeBellemex
        '
        Me.btnLinkCdeBellemex.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnLinkCdeBellemex.Enabled = False
        Me.btnLinkCdeBellemex.Location = New System.Drawing.Point(432, 216)
        Me.btnLinkCdeBellemex.Name = "btnLinkCdeBellemex"
        Me.btnLinkCdeBellemex.Size = New System.Drawing.Size(166, 28)
        Me.btnLinkCdeBellemex.TabIndex = 26
        Me.btnLinkCdeBellemex.Values.Image = CType(resources.GetObject("btnLinkCdeBellemex.Values.Image"), System.Drawing.Image)
        Me.btnLinkCdeBellemex.Values.Text = "Voir la commande Bellemex"
        '
        'txtNbFactMaxToSelect
        '
        Me.txtNbFactMaxToSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtNbFactMaxToSelect.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Control
        Me.txtNbFactMaxToSelect.ContentBackColor = System.Drawing.Color.Empty
        Me.txtNbFactMaxToSelect.ErrorContentBackColor = System.Drawing.Color.LightSalmon
        Me.txtNbFactMaxToSelect.ErrorTextColor = System.Drawing.Color.Red
        Me.txtNbFactMaxToSelect.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNbFactMaxToSelect.LabelText = "Nb. factures max à sélectionner"
        Me.txtNbFactMaxToSelect.Location = New System.Drawing.Point(75, 222)
        Me.txtNbFactMaxToSelect.Margin = New System.Windows.Forms.Padding(0)
        Me.txtNbFactMaxToSelect.MaximumDecimales = 0
        Me.txtNbFactMaxToSelect.MaximumValue = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.txtNbFactMaxToSelect.MaxLength = 4
        Me.txtNbFactMaxToSelect.MinimumValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtNbFactMaxToSelect.Name = "txtNbFactMaxToSelect"
        Me.txtNbFactMaxToSelect.Size = New System.Drawing.Size(221, 20)
        Me.txtNbFactMaxToSelect.TabIndex = 25
        Me.txtNbFactMaxToSelect.TabStop = False
        Me.txtNbFactMaxToSelect.TextColor = System.Drawing.Color.Empty
        Me.txtNbFactMaxToSelect.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'ctlMultiSelect
        '
        Me.ctlMultiSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ctlMultiSelect.Location = New System.Drawing.Point(10, 219)
        Me.ctlMultiSelect.MaximumSize = New System.Drawing.Size(50, 27)
        Me.ctlMultiSelect.MinimumSize = New System.Drawing.Size(50, 27)
        Me.ctlMultiSelect.Name = "ctlMultiSelect"
        Me.ctlMultiSelect.Size = New System.Drawing.Size(50, 27)
        Me.ctlMultiSelect.TabIndex = 24
        '
        'KryptonLabel1
        '
        Me.KryptonLabel1.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
        Me.KryptonLabel1.Location = New System.Drawing.Point(3, 3)
        Me.KryptonLabel1.Name = "KryptonLabel1"
        Me.KryptonLabel1.Size = New System.Drawing.Size(155, 24)
        Me.KryptonLabel1.TabIndex = 23
        Me.KryptonLabel1.Values.Text = "Liste des factures"
        '
        'grpBilan
        '
        Me.grpBilan.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpBilan.Location = New System.Drawing.Point(0, 0)
        Me.grpBilan.Name = "grpBilan"
        '
        'grpBilan.Panel
        '
        Me.grpBilan.Panel.Controls.Add(Me.KryptonLabel2)
        Me.grpBilan.Panel.Controls.Add(Me.dGridTarifications)
        Me.grpBilan.Size = New System.Drawing.Size(561, 144)
        Me.grpBilan.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.grpBilan.StateCommon.Border.Rounding = 7
        Me.grpBilan.TabIndex = 4
        '
        'KryptonLabel2
        '
        Me.KryptonLabel2.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
        Me.KryptonLabel2.Location = New System.Drawing.Point(4, 3)
        Me.KryptonLabel2.Name = "KryptonLabel2"
        Me.KryptonLabel2.Size = New System.Drawing.Size(65, 24)
        Me.KryptonLabel2.TabIndex = 23
        Me.KryptonLabel2.Values.Text = "BILAN"
        '
        'dGridTarifications
        '
        Me.dGridTarifications.AllowUserToAddRows = False
        Me.dGridTarifications.AllowUserToDeleteRows = False
        Me.dGridTarifications.AllowUserToResizeRows = False
        DataGridViewCellStyle10.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle10.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(198, Byte), Integer))
        DataGridViewCellStyle10.SelectionForeColor = System.Drawing.Color.White
        Me.dGridTarifications.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle10
        Me.dGridTarifications.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dGridTarifications.AutoGenerateColumns = False
        Me.dGridTarifications.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.dGridTarifications.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.NombreCotisations, Me.NombreTotal, Me.TarifArticleLibelle, Me.MontantUnitHT, Me.TotalHT, Me.TauxTva, Me.TotalTva, Me.TotalTtc})
        Me.dGridTarifications.DataSource = Me.dbindTarifications
        Me.dGridTarifications.DisableContextMenu = False
        Me.dGridTarifications.DisableTopLeftMenu = False
        Me.dGridTarifications.Location = New System.Drawing.Point(75, 3)
        Me.dGridTarifications.Name = "dGridTarifications"
        Me.dGridTarifications.ReadOnly = True
        Me.dGridTarifications.RowHeadersWidth = 20
        Me.dGridTarifications.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dGridTarifications.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dGridTarifications.Size = New System.Drawing.Size(477, 129)
        Me.dGridTarifications.TabIndex = 24
        '
        'NombreCotisations
        '
        Me.NombreCotisations.DataPropertyName = "NombrePieceComptables"
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.NombreCotisations.DefaultCellStyle = DataGridViewCellStyle11
        Me.NombreCotisations.HeaderText = "Nb. Fact."
        Me.NombreCotisations.Name = "NombreCotisations"
        Me.NombreCotisations.ReadOnly = True
        Me.NombreCotisations.Width = 80
        '
        'NombreTotal
        '
        Me.NombreTotal.DataPropertyName = "Nombre"
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle12.Format = "N3"
        DataGridViewCellStyle12.NullValue = Nothing
        Me.NombreTotal.DefaultCellStyle = DataGridViewCellStyle12
        Me.NombreTotal.HeaderText = "Nb."
        Me.NombreTotal.Name = "NombreTotal"
        Me.NombreTotal.ReadOnly = True
        Me.NombreTotal.Width = 53
        '
        'TarifArticleLibelle
        '
        Me.TarifArticleLibelle.DataPropertyName = "Libelle"
        Me.TarifArticleLibelle.HeaderText = "Article"
        Me.TarifArticleLibelle.Name = "TarifArticleLibelle"
        Me.TarifArticleLibelle.ReadOnly = True
        Me.TarifArticleLibelle.Width = 65
        '
        'MontantUnitHT
        '
        Me.MontantUnitHT.DataPropertyName = "MontantUnitHT"
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle13.Format = "C2"
        Me.MontantUnitHT.DefaultCellStyle = DataGridViewCellStyle13
        Me.MontantUnitHT.HeaderText = "Px Unit."
        Me.MontantUnitHT.Name = "MontantUnitHT"
        Me.MontantUnitHT.ReadOnly = True
        Me.MontantUnitHT.Width = 73
        '
        'TotalHT
        '
        Me.TotalHT.DataPropertyName = "TotalHT"
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle14.Format = "C2"
        Me.TotalHT.DefaultCellStyle = DataGridViewCellStyle14
        Me.TotalHT.HeaderText = "HT"
        Me.TotalHT.Name = "TotalHT"
        Me.TotalHT.ReadOnly = True
        Me.TotalHT.Width = 51
        '
        'TauxTva
        '
        Me.TauxTva.DataPropertyName = "TauxTva"
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle15.Format = "P2"
        Me.TauxTva.DefaultCellStyle = DataGridViewCellStyle15
        Me.TauxTva.HeaderText = "Tx TVA"
        Me.TauxTva.Name = "TauxTva"
        Me.TauxTva.ReadOnly = True
        Me.TauxTva.Width = 72
        '
        'TotalTva
        '
        Me.TotalTva.DataPropertyName = "TotalTva"
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle16.Format = "C2"
        Me.TotalTva.DefaultCellStyle = DataGridViewCellStyle16
        Me.TotalTva.HeaderText = "TVA"
        Me.TotalTva.Name = "TotalTva"
        Me.TotalTva.ReadOnly = True
        Me.TotalTva.Width = 57
        '
        'TotalTtc
        '
        Me.TotalTtc.DataPropertyName = "TotalTtc"
        DataGridViewCellStyle17.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle17.Format = "C2"
        DataGridViewCellStyle17.NullValue = Nothing
        Me.TotalTtc.DefaultCellStyle = DataGridViewCellStyle17
        Me.TotalTtc.HeaderText = "TTC"
        Me.TotalTtc.Name = "TotalTtc"
        Me.TotalTtc.ReadOnly = True
        Me.TotalTtc.Width = 57
        '
        'dbindTarifications
        '
        Me.dbindTarifications.DataSource = GetType(Lordaren.Facturation.Objets.TarifArticleForStats)
        '
        'txtTvaCollectee
        '
        Me.txtTvaCollectee.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTvaCollectee.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Control
        Me.txtTvaCollectee.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTvaCollectee.LabelText = "T.V.A"
        Me.txtTvaCollectee.Location = New System.Drawing.Point(179, 116)
        Me.txtTvaCollectee.MaxLength = 32767
        Me.txtTvaCollectee.Name = "txtTvaCollectee"
        Me.txtTvaCollectee.Size = New System.Drawing.Size(149, 19)
        Me.txtTvaCollectee.TabIndex = 26
        Me.txtTvaCollectee.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtTvaCollectee.TextBackColor = System.Drawing.Color.Empty
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.AllowUserToResizeRows = False
        DataGridViewCellStyle18.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle18.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(198, Byte), Integer))
        DataGridViewCellStyle18.SelectionForeColor = System.Drawing.Color.White
        Me.DataGridView1.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle18
        Me.DataGridView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridView1.AutoGenerateColumns = False
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.NumeroCompteBudgetaire, Me.SommeHT})
        Me.DataGridView1.DataSource = Me.dBindImputationsComptables
        Me.DataGridView1.DisableContextMenu = False
        Me.DataGridView1.DisableTopLeftMenu = False
        Me.DataGridView1.Location = New System.Drawing.Point(5, 3)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        Me.DataGridView1.RowHeadersWidth = 20
        Me.DataGridView1.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.DataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView1.Size = New System.Drawing.Size(323, 107)
        Me.DataGridView1.TabIndex = 25
        '
        'NumeroCompteBudgetaire
        '
        Me.NumeroCompteBudgetaire.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.NumeroCompteBudgetaire.DataPropertyName = "LibelleComplet"
        DataGridViewCellStyle19.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.NumeroCompteBudgetaire.DefaultCellStyle = DataGridViewCellStyle19
        Me.NumeroCompteBudgetaire.HeaderText = "Compt. / Sect. Anal."
        Me.NumeroCompteBudgetaire.Name = "NumeroCompteBudgetaire"
        Me.NumeroCompteBudgetaire.ReadOnly = True
        '
        'SommeHT
        '
        Me.SommeHT.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.SommeHT.DataPropertyName = "SommeHT"
        DataGridViewCellStyle20.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle20.Format = "C2"
        Me.SommeHT.DefaultCellStyle = DataGridViewCellStyle20
        Me.SommeHT.HeaderText = "H.T"
        Me.SommeHT.Name = "SommeHT"
        Me.SommeHT.ReadOnly = True
        '
        'dBindImputationsComptables
        '
        Me.dBindImputationsComptables.DataSource = GetType(Lordaren.Facturation.Objets.BilanImputationCompta)
        '
        'KryptonSplitContainer1
        '
        Me.KryptonSplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.KryptonSplitContainer1.Cursor = System.Windows.Forms.Cursors.Default
        Me.KryptonSplitContainer1.Location = New System.Drawing.Point(0, 86)
        Me.KryptonSplitContainer1.Name = "KryptonSplitContainer1"
        Me.KryptonSplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'KryptonSplitContainer1.Panel1
        '
        Me.KryptonSplitContainer1.Panel1.Controls.Add(Me.KryptonSplitContainer2)
        '
        'KryptonSplitContainer1.Panel2
        '
        Me.KryptonSplitContainer1.Panel2.Controls.Add(Me.grpFactures)
        Me.KryptonSplitContainer1.SeparatorStyle = ComponentFactory.Krypton.Toolkit.SeparatorStyle.HighProfile
        Me.KryptonSplitContainer1.Size = New System.Drawing.Size(907, 407)
        Me.KryptonSplitContainer1.SplitterDistance = 144
        Me.KryptonSplitContainer1.TabIndex = 5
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
        Me.KryptonSplitContainer2.Panel1.Controls.Add(Me.grpBilan)
        '
        'KryptonSplitContainer2.Panel2
        '
        Me.KryptonSplitContainer2.Panel2.Controls.Add(Me.KryptonGroup1)
        Me.KryptonSplitContainer2.SeparatorStyle = ComponentFactory.Krypton.Toolkit.SeparatorStyle.HighProfile
        Me.KryptonSplitContainer2.Size = New System.Drawing.Size(907, 144)
        Me.KryptonSplitContainer2.SplitterDistance = 561
        Me.KryptonSplitContainer2.TabIndex = 0
        '
        'KryptonGroup1
        '
        Me.KryptonGroup1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.KryptonGroup1.Location = New System.Drawing.Point(0, 0)
        Me.KryptonGroup1.Name = "KryptonGroup1"
        '
        'KryptonGroup1.Panel
        '
        Me.KryptonGroup1.Panel.Controls.Add(Me.txtTotalHT)
        Me.KryptonGroup1.Panel.Controls.Add(Me.DataGridView1)
        Me.KryptonGroup1.Panel.Controls.Add(Me.txtTvaCollectee)
        Me.KryptonGroup1.Size = New System.Drawing.Size(341, 144)
        Me.KryptonGroup1.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.KryptonGroup1.StateCommon.Border.Rounding = 7
        Me.KryptonGroup1.TabIndex = 5
        '
        'txtTotalHT
        '
        Me.txtTotalHT.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTotalHT.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Control
        Me.txtTotalHT.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTotalHT.LabelText = "Total HT"
        Me.txtTotalHT.Location = New System.Drawing.Point(7, 116)
        Me.txtTotalHT.MaxLength = 32767
        Me.txtTotalHT.Name = "txtTotalHT"
        Me.txtTotalHT.Size = New System.Drawing.Size(166, 19)
        Me.txtTotalHT.TabIndex = 27
        Me.txtTotalHT.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtTotalHT.TextBackColor = System.Drawing.Color.Empty
        '
        'DetailLot
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BanniereImage = CType(resources.GetObject("$this.BanniereImage"), System.Drawing.Image)
        Me.BanniereTexte = "%Texte%"
        Me.BanniereTitre = "%Titre%"
        Me.ClientSize = New System.Drawing.Size(907, 518)
        Me.Controls.Add(Me.KryptonSplitContainer1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(923, 557)
        Me.Name = "DetailLot"
        Me.ShowBanniere = True
        Me.ShowStatusStrip = True
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "%type% - Détail des factures"
        Me.Controls.SetChildIndex(Me.KryptonSplitContainer1, 0)
        CType(Me.dGrid_Factures, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dBindFactures, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpFactures.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpFactures.Panel.ResumeLayout(False)
        Me.grpFactures.Panel.PerformLayout()
        CType(Me.grpFactures, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpFactures.ResumeLayout(False)
        CType(Me.txtNbFactMaxToSelect, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ctlMultiSelect, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpBilan.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpBilan.Panel.ResumeLayout(False)
        Me.grpBilan.Panel.PerformLayout()
        CType(Me.grpBilan, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpBilan.ResumeLayout(False)
        CType(Me.dGridTarifications, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dbindTarifications, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtTvaCollectee, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dBindImputationsComptables, System.ComponentModel.ISupportInitialize).EndInit()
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
        CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup1.Panel.ResumeLayout(False)
        CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup1.ResumeLayout(False)
        CType(Me.txtTotalHT, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents Btn_Fermer As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents dGrid_Factures As GallaTor.Winforms.Krypton.Controls.DataGridView
    Private WithEvents dBindFactures As System.Windows.Forms.BindingSource
    Private WithEvents Btn_ViewDetail As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents grpFactures As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents ctlMultiSelect As GallaTor.Winforms.Krypton.Controls.MultiSelect
    Private WithEvents grpBilan As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents KryptonLabel2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents dbindTarifications As System.Windows.Forms.BindingSource
    Private WithEvents dGridTarifications As GallaTor.Winforms.Krypton.Controls.DataGridView
    Private WithEvents dBindImputationsComptables As System.Windows.Forms.BindingSource
    Private WithEvents DataGridView1 As GallaTor.Winforms.Krypton.Controls.DataGridView
    Private WithEvents txtTvaCollectee As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents NumeroCompteBudgetaire As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents SommeHT As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents KryptonSplitContainer1 As ComponentFactory.Krypton.Toolkit.KryptonSplitContainer
    Private WithEvents KryptonSplitContainer2 As ComponentFactory.Krypton.Toolkit.KryptonSplitContainer
    Private WithEvents KryptonGroup1 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents NombreCotisations As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents NombreTotal As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents TarifArticleLibelle As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents MontantUnitHT As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents TotalHT As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents TauxTva As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents TotalTva As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents TotalTtc As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents txtNbFactMaxToSelect As GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox
    Private WithEvents btnLinkCdeBellemex As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents btnRetirerFacture As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents colSelected As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Col_LibelleNumeroOrdre As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_LibelleAnnee As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_LibelleTypePrestation As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colNumeroReferenceCommande As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colLibelleCommandeBellemexTotalTtc As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_EditFormGrid_NumCheptel As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_EditFormGrid_Nom As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_EditFormGrid_Commune As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_TotalTtc As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_LibelleNumeroTitre As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_DateTitre As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LotCdeReferenceExterne As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents txtTotalHT As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
End Class
End Namespace
