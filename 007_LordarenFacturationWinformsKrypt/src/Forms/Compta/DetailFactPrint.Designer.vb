Namespace Forms.Compta
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public NotInheritable Class DetailFactPrint
  Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing AndAlso components IsNot Nothing Then
      components.Dispose()
    End If

    MyBase.Dispose(disposing)
  End Sub

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DetailFactPrint))
    Dim DataGridViewCellStyle21 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle22 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle23 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle24 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle25 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle26 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle27 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle28 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Me.Btn_Fermer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
    Me.Btn_ViewDetail = New ComponentFactory.Krypton.Toolkit.KryptonButton()
    Me.Btn_Print = New ComponentFactory.Krypton.Toolkit.KryptonButton()
    Me.dGrid_Factures = New GallaTor.Winforms.Krypton.Controls.DataGridView()
    Me.KryptonGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
    Me.radNewSepa = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
    Me.radOldSepa = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
    Me.radTous = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
    Me.txt_MaxLotImpression = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
    Me.KryptonLabel2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
    Me.Btn_RemettreEnEdition = New ComponentFactory.Krypton.Toolkit.KryptonButton()
    Me.MultiSel_Liste = New GallaTor.Winforms.Krypton.Controls.MultiSelect()
    Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
    Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
    Me.dBindFactures = New System.Windows.Forms.BindingSource(Me.components)
    Me.Col_Selected = New System.Windows.Forms.DataGridViewCheckBoxColumn()
    Me.Col_LibelleDateFirstEditionFacture = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.Col_LibelleNumeroTitre = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.Col_DateTitre = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.colLettrageMuseDiminutionRecetteCVO = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.Col_LibelleNumeroOrdre = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.Col_LibelleAnnee = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.Col_LibelleTypePrestation = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.Col_EditFormGrid_NumCheptel = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.Col_EditFormGrid_Nom = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.Col_EditFormGrid_Commune = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.Col_TotalTtc = New System.Windows.Forms.DataGridViewTextBoxColumn()
    CType(Me.dGrid_Factures, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.KryptonGroup1.Panel.SuspendLayout()
    Me.KryptonGroup1.SuspendLayout()
    CType(Me.MultiSel_Liste, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.dBindFactures, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'Btn_Fermer
    '
    Me.Btn_Fermer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Btn_Fermer.Location = New System.Drawing.Point(663, 260)
    Me.Btn_Fermer.Name = "Btn_Fermer"
    Me.Btn_Fermer.Size = New System.Drawing.Size(70, 27)
    Me.Btn_Fermer.TabIndex = 8
    Me.Btn_Fermer.Values.Image = CType(resources.GetObject("Btn_Fermer.Values.Image"), System.Drawing.Image)
    Me.Btn_Fermer.Values.Text = "Fermer"
    '
    'Btn_ViewDetail
    '
    Me.Btn_ViewDetail.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Btn_ViewDetail.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Btn_ViewDetail.Location = New System.Drawing.Point(518, 10)
    Me.Btn_ViewDetail.Name = "Btn_ViewDetail"
    Me.Btn_ViewDetail.Size = New System.Drawing.Size(217, 24)
    Me.Btn_ViewDetail.TabIndex = 1
    Me.Btn_ViewDetail.Values.Image = CType(resources.GetObject("Btn_ViewDetail.Values.Image"), System.Drawing.Image)
    Me.Btn_ViewDetail.Values.Text = "Visualiser la facture sélectionnée"
    '
    'Btn_Print
    '
    Me.Btn_Print.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.Btn_Print.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Btn_Print.Location = New System.Drawing.Point(64, 260)
    Me.Btn_Print.Name = "Btn_Print"
    Me.Btn_Print.Size = New System.Drawing.Size(211, 27)
    Me.Btn_Print.TabIndex = 3
    Me.Btn_Print.Values.Image = CType(resources.GetObject("Btn_Print.Values.Image"), System.Drawing.Image)
    Me.Btn_Print.Values.Text = "Imprimer  les factures sélectionnées"
    '
    'dGrid_Factures
    '
    Me.dGrid_Factures.AllowUserToAddRows = False
    Me.dGrid_Factures.AllowUserToDeleteRows = False
    Me.dGrid_Factures.AllowUserToResizeRows = False
    DataGridViewCellStyle21.BackColor = System.Drawing.Color.White
    DataGridViewCellStyle21.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(198, Byte), Integer))
    DataGridViewCellStyle21.SelectionForeColor = System.Drawing.Color.White
    Me.dGrid_Factures.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle21
    Me.dGrid_Factures.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.dGrid_Factures.AutoGenerateColumns = False
    Me.dGrid_Factures.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_Selected, Me.Col_LibelleDateFirstEditionFacture, Me.Col_LibelleNumeroTitre, Me.Col_DateTitre, Me.colLettrageMuseDiminutionRecetteCVO, Me.Col_LibelleNumeroOrdre, Me.Col_LibelleAnnee, Me.Col_LibelleTypePrestation, Me.Col_EditFormGrid_NumCheptel, Me.Col_EditFormGrid_Nom, Me.Col_EditFormGrid_Commune, Me.Col_TotalTtc})
    Me.dGrid_Factures.DataSource = Me.dBindFactures
    Me.dGrid_Factures.DisableContextMenu = False
    Me.dGrid_Factures.DisableTopLeftMenu = False
    Me.dGrid_Factures.Location = New System.Drawing.Point(8, 51)
    Me.dGrid_Factures.Name = "dGrid_Factures"
    Me.dGrid_Factures.RowHeadersWidth = 20
    Me.dGrid_Factures.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
    Me.dGrid_Factures.Size = New System.Drawing.Size(725, 202)
    Me.dGrid_Factures.TabIndex = 6
    '
    'KryptonGroup1
    '
    Me.KryptonGroup1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.KryptonGroup1.Location = New System.Drawing.Point(3, 86)
    Me.KryptonGroup1.Name = "KryptonGroup1"
    '
    'KryptonGroup1.Panel
    '
    Me.KryptonGroup1.Panel.Controls.Add(Me.radNewSepa)
    Me.KryptonGroup1.Panel.Controls.Add(Me.radOldSepa)
    Me.KryptonGroup1.Panel.Controls.Add(Me.radTous)
    Me.KryptonGroup1.Panel.Controls.Add(Me.txt_MaxLotImpression)
    Me.KryptonGroup1.Panel.Controls.Add(Me.KryptonLabel2)
    Me.KryptonGroup1.Panel.Controls.Add(Me.Btn_RemettreEnEdition)
    Me.KryptonGroup1.Panel.Controls.Add(Me.MultiSel_Liste)
    Me.KryptonGroup1.Panel.Controls.Add(Me.KryptonLabel1)
    Me.KryptonGroup1.Panel.Controls.Add(Me.Btn_ViewDetail)
    Me.KryptonGroup1.Panel.Controls.Add(Me.dGrid_Factures)
    Me.KryptonGroup1.Panel.Controls.Add(Me.Btn_Fermer)
    Me.KryptonGroup1.Panel.Controls.Add(Me.Btn_Print)
    Me.KryptonGroup1.Size = New System.Drawing.Size(747, 305)
    Me.KryptonGroup1.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
    Me.KryptonGroup1.StateCommon.Border.Rounding = 7
    Me.KryptonGroup1.TabIndex = 3
    '
    'radNewSepa
    '
    Me.radNewSepa.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.radNewSepa.Location = New System.Drawing.Point(217, 25)
    Me.radNewSepa.Name = "radNewSepa"
    Me.radNewSepa.Size = New System.Drawing.Size(267, 16)
    Me.radNewSepa.TabIndex = 11
    Me.radNewSepa.Values.Text = "Uniquement les nouveaux en prélèvement SEPA"
    '
    'radOldSepa
    '
    Me.radOldSepa.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.radOldSepa.Location = New System.Drawing.Point(217, 3)
    Me.radOldSepa.Name = "radOldSepa"
    Me.radOldSepa.Size = New System.Drawing.Size(285, 16)
    Me.radOldSepa.TabIndex = 10
    Me.radOldSepa.Values.Text = "Uniquement ceux qui ont déjà été prélevés en SEPA"
    '
    'radTous
    '
    Me.radTous.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.radTous.Checked = True
    Me.radTous.Location = New System.Drawing.Point(164, 14)
    Me.radTous.Name = "radTous"
    Me.radTous.Size = New System.Drawing.Size(47, 16)
    Me.radTous.TabIndex = 9
    Me.radTous.Values.Text = "Tous"
    '
    'txt_MaxLotImpression
    '
    Me.txt_MaxLotImpression.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.txt_MaxLotImpression.Location = New System.Drawing.Point(325, 264)
    Me.txt_MaxLotImpression.Name = "txt_MaxLotImpression"
    Me.txt_MaxLotImpression.Size = New System.Drawing.Size(28, 20)
    Me.txt_MaxLotImpression.TabIndex = 5
    Me.ToolTip1.SetToolTip(Me.txt_MaxLotImpression, "Limiter le lot d'édition au maximum fixé, si vide, pas de limite")
    '
    'KryptonLabel2
    '
    Me.KryptonLabel2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.KryptonLabel2.Location = New System.Drawing.Point(281, 266)
    Me.KryptonLabel2.Name = "KryptonLabel2"
    Me.KryptonLabel2.Size = New System.Drawing.Size(38, 16)
    Me.KryptonLabel2.TabIndex = 4
    Me.KryptonLabel2.Values.Text = "Max :"
    '
    'Btn_RemettreEnEdition
    '
    Me.Btn_RemettreEnEdition.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Btn_RemettreEnEdition.Location = New System.Drawing.Point(397, 260)
    Me.Btn_RemettreEnEdition.Name = "Btn_RemettreEnEdition"
    Me.Btn_RemettreEnEdition.Size = New System.Drawing.Size(260, 27)
    Me.Btn_RemettreEnEdition.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
    Me.Btn_RemettreEnEdition.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
    Me.Btn_RemettreEnEdition.TabIndex = 7
    Me.Btn_RemettreEnEdition.Values.Image = CType(resources.GetObject("Btn_RemettreEnEdition.Values.Image"), System.Drawing.Image)
    Me.Btn_RemettreEnEdition.Values.Text = "Remettre en édition les factures séléctionnées"
    '
    'MultiSel_Liste
    '
    Me.MultiSel_Liste.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.MultiSel_Liste.Location = New System.Drawing.Point(8, 260)
    Me.MultiSel_Liste.MaximumSize = New System.Drawing.Size(50, 27)
    Me.MultiSel_Liste.MinimumSize = New System.Drawing.Size(50, 27)
    Me.MultiSel_Liste.Name = "MultiSel_Liste"
    Me.MultiSel_Liste.Size = New System.Drawing.Size(50, 27)
    Me.MultiSel_Liste.TabIndex = 2
    '
    'KryptonLabel1
    '
    Me.KryptonLabel1.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
    Me.KryptonLabel1.Location = New System.Drawing.Point(3, 10)
    Me.KryptonLabel1.Name = "KryptonLabel1"
    Me.KryptonLabel1.Size = New System.Drawing.Size(155, 24)
    Me.KryptonLabel1.TabIndex = 0
    Me.KryptonLabel1.Values.Text = "Liste des factures"
    '
    'dBindFactures
    '
    Me.dBindFactures.AllowNew = False
    Me.dBindFactures.DataSource = GetType(Lordaren.Facturation.Objets.Facture)
    '
    'Col_Selected
    '
    Me.Col_Selected.DataPropertyName = "Selected"
    Me.Col_Selected.FillWeight = 20.0!
    Me.Col_Selected.HeaderText = "*"
    Me.Col_Selected.Name = "Col_Selected"
    Me.Col_Selected.Width = 20
    '
    'Col_LibelleDateFirstEditionFacture
    '
    DataGridViewCellStyle22.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
    Me.Col_LibelleDateFirstEditionFacture.DefaultCellStyle = DataGridViewCellStyle22
    Me.Col_LibelleDateFirstEditionFacture.FillWeight = 80.0!
    Me.Col_LibelleDateFirstEditionFacture.HeaderText = "Dt. Edit."
    Me.Col_LibelleDateFirstEditionFacture.Name = "Col_LibelleDateFirstEditionFacture"
    Me.Col_LibelleDateFirstEditionFacture.ReadOnly = True
    Me.Col_LibelleDateFirstEditionFacture.ToolTipText = "Date d'édition de la facture"
    Me.Col_LibelleDateFirstEditionFacture.Width = 80
    '
    'Col_LibelleNumeroTitre
    '
    Me.Col_LibelleNumeroTitre.DataPropertyName = "LibelleNumeroTitre"
    DataGridViewCellStyle23.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
    Me.Col_LibelleNumeroTitre.DefaultCellStyle = DataGridViewCellStyle23
    Me.Col_LibelleNumeroTitre.FillWeight = 60.0!
    Me.Col_LibelleNumeroTitre.HeaderText = "N° tit."
    Me.Col_LibelleNumeroTitre.Name = "Col_LibelleNumeroTitre"
    Me.Col_LibelleNumeroTitre.ReadOnly = True
    Me.Col_LibelleNumeroTitre.Width = 60
    '
    'Col_DateTitre
    '
    Me.Col_DateTitre.DataPropertyName = "DateTitre"
    DataGridViewCellStyle24.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
    Me.Col_DateTitre.DefaultCellStyle = DataGridViewCellStyle24
    Me.Col_DateTitre.FillWeight = 80.0!
    Me.Col_DateTitre.HeaderText = "Dt. titre"
    Me.Col_DateTitre.Name = "Col_DateTitre"
    Me.Col_DateTitre.ReadOnly = True
    Me.Col_DateTitre.Width = 80
    '
    'colLettrageMuseDiminutionRecetteCVO
    '
    Me.colLettrageMuseDiminutionRecetteCVO.DataPropertyName = "LettrageMuseDiminutionRecetteCVO"
    Me.colLettrageMuseDiminutionRecetteCVO.HeaderText = "Dim. recette CVO"
    Me.colLettrageMuseDiminutionRecetteCVO.Name = "colLettrageMuseDiminutionRecetteCVO"
    Me.colLettrageMuseDiminutionRecetteCVO.Width = 115
    '
    'Col_LibelleNumeroOrdre
    '
    Me.Col_LibelleNumeroOrdre.DataPropertyName = "LibelleNumeroOrdre"
    DataGridViewCellStyle25.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
    Me.Col_LibelleNumeroOrdre.DefaultCellStyle = DataGridViewCellStyle25
    Me.Col_LibelleNumeroOrdre.FillWeight = 50.0!
    Me.Col_LibelleNumeroOrdre.HeaderText = "N°"
    Me.Col_LibelleNumeroOrdre.Name = "Col_LibelleNumeroOrdre"
    Me.Col_LibelleNumeroOrdre.ReadOnly = True
    Me.Col_LibelleNumeroOrdre.Width = 50
    '
    'Col_LibelleAnnee
    '
    Me.Col_LibelleAnnee.DataPropertyName = "LibelleAnnee"
    DataGridViewCellStyle26.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
    Me.Col_LibelleAnnee.DefaultCellStyle = DataGridViewCellStyle26
    Me.Col_LibelleAnnee.FillWeight = 40.0!
    Me.Col_LibelleAnnee.HeaderText = "An."
    Me.Col_LibelleAnnee.Name = "Col_LibelleAnnee"
    Me.Col_LibelleAnnee.ReadOnly = True
    Me.Col_LibelleAnnee.Width = 40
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
    'Col_EditFormGrid_NumCheptel
    '
    Me.Col_EditFormGrid_NumCheptel.DataPropertyName = "IdentifiantTiers"
    DataGridViewCellStyle27.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
    Me.Col_EditFormGrid_NumCheptel.DefaultCellStyle = DataGridViewCellStyle27
    Me.Col_EditFormGrid_NumCheptel.FillWeight = 80.0!
    Me.Col_EditFormGrid_NumCheptel.HeaderText = "N° Tiers"
    Me.Col_EditFormGrid_NumCheptel.Name = "Col_EditFormGrid_NumCheptel"
    Me.Col_EditFormGrid_NumCheptel.ReadOnly = True
    Me.Col_EditFormGrid_NumCheptel.Width = 80
    '
    'Col_EditFormGrid_Nom
    '
    Me.Col_EditFormGrid_Nom.DataPropertyName = "DenominationTiers"
    Me.Col_EditFormGrid_Nom.FillWeight = 170.0!
    Me.Col_EditFormGrid_Nom.HeaderText = "Nom"
    Me.Col_EditFormGrid_Nom.Name = "Col_EditFormGrid_Nom"
    Me.Col_EditFormGrid_Nom.ReadOnly = True
    Me.Col_EditFormGrid_Nom.Width = 170
    '
    'Col_EditFormGrid_Commune
    '
    Me.Col_EditFormGrid_Commune.DataPropertyName = "CommuneTiers"
    Me.Col_EditFormGrid_Commune.HeaderText = "Commune"
    Me.Col_EditFormGrid_Commune.Name = "Col_EditFormGrid_Commune"
    Me.Col_EditFormGrid_Commune.ReadOnly = True
    '
    'Col_TotalTtc
    '
    Me.Col_TotalTtc.DataPropertyName = "LibelleTotalTtc"
    DataGridViewCellStyle28.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
    Me.Col_TotalTtc.DefaultCellStyle = DataGridViewCellStyle28
    Me.Col_TotalTtc.FillWeight = 60.0!
    Me.Col_TotalTtc.HeaderText = "Total"
    Me.Col_TotalTtc.Name = "Col_TotalTtc"
    Me.Col_TotalTtc.ReadOnly = True
    Me.Col_TotalTtc.Width = 60
    '
    'DetailFactPrint
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.BanniereImage = CType(resources.GetObject("$this.BanniereImage"), System.Drawing.Image)
    Me.BanniereTexte = "Cette fenêtre vous permet d'imprimer ou de réimprimer une facture."
    Me.BanniereTitre = "Impression ou réimpression de factures"
    Me.ClientSize = New System.Drawing.Size(753, 416)
    Me.Controls.Add(Me.KryptonGroup1)
    Me.Cursor = System.Windows.Forms.Cursors.Default
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.MinimumSize = New System.Drawing.Size(600, 450)
    Me.Name = "DetailFactPrint"
    Me.ShowBanniere = True
    Me.ShowStatusStrip = True
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "Facturation - Demande de facturation - Impression / Réimpression de factures"
    Me.Controls.SetChildIndex(Me.KryptonGroup1, 0)
    CType(Me.dGrid_Factures, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).EndInit()
    Me.KryptonGroup1.Panel.ResumeLayout(False)
    Me.KryptonGroup1.Panel.PerformLayout()
    CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).EndInit()
    Me.KryptonGroup1.ResumeLayout(False)
    CType(Me.MultiSel_Liste, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.dBindFactures, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Private WithEvents Btn_Fermer As ComponentFactory.Krypton.Toolkit.KryptonButton
  Private WithEvents dGrid_Factures As GallaTor.Winforms.Krypton.Controls.DataGridView
  Private WithEvents dBindFactures As Global.System.Windows.Forms.BindingSource
  Private WithEvents Btn_Print As ComponentFactory.Krypton.Toolkit.KryptonButton
  Private WithEvents Btn_ViewDetail As ComponentFactory.Krypton.Toolkit.KryptonButton
  Private WithEvents KryptonGroup1 As ComponentFactory.Krypton.Toolkit.KryptonGroup
  Private WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
  Private WithEvents MultiSel_Liste As GallaTor.Winforms.Krypton.Controls.MultiSelect
  Private WithEvents Btn_RemettreEnEdition As ComponentFactory.Krypton.Toolkit.KryptonButton
  Private WithEvents txt_MaxLotImpression As ComponentFactory.Krypton.Toolkit.KryptonTextBox
  Private WithEvents KryptonLabel2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
  Private WithEvents ToolTip1 As Global.System.Windows.Forms.ToolTip
  Private WithEvents radNewSepa As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
  Private WithEvents radOldSepa As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
  Private WithEvents radTous As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
  Friend WithEvents Col_Selected As Global.System.Windows.Forms.DataGridViewCheckBoxColumn
  Friend WithEvents Col_LibelleDateFirstEditionFacture As Global.System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents Col_LibelleNumeroTitre As Global.System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents Col_DateTitre As Global.System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents colLettrageMuseDiminutionRecetteCVO As Global.System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents Col_LibelleNumeroOrdre As Global.System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents Col_LibelleAnnee As Global.System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents Col_LibelleTypePrestation As Global.System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents Col_EditFormGrid_NumCheptel As Global.System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents Col_EditFormGrid_Nom As Global.System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents Col_EditFormGrid_Commune As Global.System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents Col_TotalTtc As Global.System.Windows.Forms.DataGridViewTextBoxColumn
End Class
End Namespace
