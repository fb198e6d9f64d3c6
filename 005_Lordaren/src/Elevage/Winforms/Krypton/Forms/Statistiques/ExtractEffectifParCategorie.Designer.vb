Namespace Elevage.Winforms.Krypton.Forms.Statistiques
	<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
	Partial Public NotInheritable Class ExtractEffectifParCategorie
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
			Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ExtractEffectifParCategorie))
			Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
			Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
			Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
			Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
			Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
			Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
			Me.Btn_ResetListe = New ComponentFactory.Krypton.Toolkit.KryptonButton()
			Me.Btn_RechercherMasse = New ComponentFactory.Krypton.Toolkit.KryptonButton()
			Me.Btn_Ajouter = New ComponentFactory.Krypton.Toolkit.KryptonButton()
			Me.Lbl_Cheptel = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
			Me.uChep_Cheptel = New Lordaren.Winforms.Krypton.Controls.TiersSelector()
			Me.cmbModeExtraction = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
			Me.dGrid_Effectifs = New GallaTor.Winforms.Krypton.Controls.DataGridView()
			Me.Col_Selected = New System.Windows.Forms.DataGridViewCheckBoxColumn()
			Me.Col_NumCheptel = New System.Windows.Forms.DataGridViewTextBoxColumn()
			Me.Col_Cheptel_NomEleveur = New System.Windows.Forms.DataGridViewTextBoxColumn()
			Me.Col_CdModeExtraction = New System.Windows.Forms.DataGridViewTextBoxColumn()
			Me.Col_DtEffectif = New System.Windows.Forms.DataGridViewTextBoxColumn()
			Me.Col_DtExtraction = New System.Windows.Forms.DataGridViewTextBoxColumn()
			Me.col_NombreBovinsLibelle = New System.Windows.Forms.DataGridViewTextBoxColumn()
			Me.dBind_Effectifs = New System.Windows.Forms.BindingSource(Me.components)
			Me.Btn_Fermer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
			Me.Btn_Supprimer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
			Me.Btn_CalcEffectifs = New ComponentFactory.Krypton.Toolkit.KryptonButton()
			Me.Btn_ExportXLS = New ComponentFactory.Krypton.Toolkit.KryptonButton()
			Me.dial_SaveXls = New System.Windows.Forms.SaveFileDialog()
			Me.Btn_Detail = New ComponentFactory.Krypton.Toolkit.KryptonButton()
			Me.KryptonGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
			Me.dtPick_DtEffectif = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
			Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
			Me.KryptonGroup2 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
			Me.KryptonLabel2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
			Me.MultiSelectCheptels = New GallaTor.Winforms.Krypton.Controls.MultiSelect()
			CType(Me.uChep_Cheptel, System.ComponentModel.ISupportInitialize).BeginInit()
			CType(Me.cmbModeExtraction, System.ComponentModel.ISupportInitialize).BeginInit()
			CType(Me.dGrid_Effectifs, System.ComponentModel.ISupportInitialize).BeginInit()
			CType(Me.dBind_Effectifs, System.ComponentModel.ISupportInitialize).BeginInit()
			CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
			CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
			Me.KryptonGroup1.Panel.SuspendLayout()
			Me.KryptonGroup1.SuspendLayout()
			CType(Me.dtPick_DtEffectif, System.ComponentModel.ISupportInitialize).BeginInit()
			CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
			CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
			Me.KryptonGroup2.Panel.SuspendLayout()
			Me.KryptonGroup2.SuspendLayout()
			CType(Me.MultiSelectCheptels, System.ComponentModel.ISupportInitialize).BeginInit()
			Me.SuspendLayout()
			'
			'Btn_ResetListe
			'
			Me.Btn_ResetListe.Location = New System.Drawing.Point(558, 50)
			Me.Btn_ResetListe.Name = "Btn_ResetListe"
			Me.Btn_ResetListe.Size = New System.Drawing.Size(132, 28)
			Me.Btn_ResetListe.TabIndex = 8
			Me.Btn_ResetListe.Values.Image = CType(resources.GetObject("Btn_ResetListe.Values.Image"), System.Drawing.Image)
			Me.Btn_ResetListe.Values.Text = "Réinitialiser la liste"
			'
			'Btn_RechercherMasse
			'
			Me.Btn_RechercherMasse.Location = New System.Drawing.Point(305, 50)
			Me.Btn_RechercherMasse.Name = "Btn_RechercherMasse"
			Me.Btn_RechercherMasse.Size = New System.Drawing.Size(247, 28)
			Me.Btn_RechercherMasse.TabIndex = 7
			Me.Btn_RechercherMasse.Values.Image = CType(resources.GetObject("Btn_RechercherMasse.Values.Image"), System.Drawing.Image)
			Me.Btn_RechercherMasse.Values.Text = "Charger par rapport à la date de clôture"
			'
			'Btn_Ajouter
			'
			Me.Btn_Ajouter.Location = New System.Drawing.Point(184, 50)
			Me.Btn_Ajouter.Name = "Btn_Ajouter"
			Me.Btn_Ajouter.Size = New System.Drawing.Size(115, 28)
			Me.Btn_Ajouter.TabIndex = 6
			Me.Btn_Ajouter.Values.Image = CType(resources.GetObject("Btn_Ajouter.Values.Image"), System.Drawing.Image)
			Me.Btn_Ajouter.Values.Text = "Ajouter à la liste"
			'
			'Lbl_Cheptel
			'
			Me.Lbl_Cheptel.Location = New System.Drawing.Point(3, 54)
			Me.Lbl_Cheptel.Name = "Lbl_Cheptel"
			Me.Lbl_Cheptel.Size = New System.Drawing.Size(49, 16)
			Me.Lbl_Cheptel.TabIndex = 4
			Me.Lbl_Cheptel.Values.Text = "Cheptel"
			'
			'uChep_Cheptel
			'
			Me.uChep_Cheptel.AllowedTiers = Lordaren.InterServices.Objets.TiersFilterMode.Cheptel
			Me.uChep_Cheptel.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.OpaqueInherit
			Me.uChep_Cheptel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
			Me.uChep_Cheptel.Location = New System.Drawing.Point(72, 51)
			Me.uChep_Cheptel.MaxLength = 8
			Me.uChep_Cheptel.Name = "uChep_Cheptel"
			Me.uChep_Cheptel.NumeroTiers = CType(resources.GetObject("uChep_Cheptel.NumeroTiers"), Lordaren.InterServices.Objets.IdentifiantTiers)
			Me.uChep_Cheptel.Size = New System.Drawing.Size(106, 20)
			Me.uChep_Cheptel.TabIndex = 5
			'
			'cmbModeExtraction
			'
			Me.cmbModeExtraction.BackColor = System.Drawing.Color.White
			Me.cmbModeExtraction.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.OpaqueInherit
			Me.cmbModeExtraction.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
			Me.cmbModeExtraction.Location = New System.Drawing.Point(205, 23)
			Me.cmbModeExtraction.Name = "cmbModeExtraction"
			Me.cmbModeExtraction.Size = New System.Drawing.Size(485, 18)
			Me.cmbModeExtraction.TabIndex = 3
			Me.cmbModeExtraction.TabStop = False
			Me.cmbModeExtraction.Titre = "Mode de calcul"
			'
			'dGrid_Effectifs
			'
			Me.dGrid_Effectifs.AllowUserToAddRows = False
			Me.dGrid_Effectifs.AllowUserToDeleteRows = False
			Me.dGrid_Effectifs.AllowUserToResizeRows = False
			DataGridViewCellStyle1.BackColor = System.Drawing.Color.White
			DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(198, Byte), Integer))
			DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.White
			Me.dGrid_Effectifs.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
			Me.dGrid_Effectifs.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
						Or System.Windows.Forms.AnchorStyles.Left) _
						Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.dGrid_Effectifs.AutoGenerateColumns = False
			Me.dGrid_Effectifs.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_Selected, Me.Col_NumCheptel, Me.Col_Cheptel_NomEleveur, Me.Col_CdModeExtraction, Me.Col_DtEffectif, Me.Col_DtExtraction, Me.col_NombreBovinsLibelle})
			Me.dGrid_Effectifs.DataSource = Me.dBind_Effectifs
			Me.dGrid_Effectifs.DisableContextMenu = False
			Me.dGrid_Effectifs.DisableTopLeftMenu = False
			Me.dGrid_Effectifs.Location = New System.Drawing.Point(3, 24)
			Me.dGrid_Effectifs.MultiSelect = False
			Me.dGrid_Effectifs.Name = "dGrid_Effectifs"
			Me.dGrid_Effectifs.RowHeadersWidth = 20
			Me.dGrid_Effectifs.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
			Me.dGrid_Effectifs.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
			Me.dGrid_Effectifs.Size = New System.Drawing.Size(722, 330)
			Me.dGrid_Effectifs.TabIndex = 1
			'
			'Col_Selected
			'
			Me.Col_Selected.DataPropertyName = "Selected"
			Me.Col_Selected.FillWeight = 20.0!
			Me.Col_Selected.HeaderText = "*"
			Me.Col_Selected.Name = "Col_Selected"
			Me.Col_Selected.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
			Me.Col_Selected.Width = 20
			'
			'Col_NumCheptel
			'
			Me.Col_NumCheptel.DataPropertyName = "IdentifiantTiers"
			DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
			Me.Col_NumCheptel.DefaultCellStyle = DataGridViewCellStyle2
			Me.Col_NumCheptel.FillWeight = 65.0!
			Me.Col_NumCheptel.HeaderText = "Cheptel"
			Me.Col_NumCheptel.Name = "Col_NumCheptel"
			Me.Col_NumCheptel.ReadOnly = True
			Me.Col_NumCheptel.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
			Me.Col_NumCheptel.Width = 65
			'
			'Col_Cheptel_NomEleveur
			'
			Me.Col_Cheptel_NomEleveur.DataPropertyName = "CheptelNomEleveur"
			Me.Col_Cheptel_NomEleveur.FillWeight = 240.0!
			Me.Col_Cheptel_NomEleveur.HeaderText = "Nom de l'éleveur"
			Me.Col_Cheptel_NomEleveur.Name = "Col_Cheptel_NomEleveur"
			Me.Col_Cheptel_NomEleveur.ReadOnly = True
			Me.Col_Cheptel_NomEleveur.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
			Me.Col_Cheptel_NomEleveur.Width = 240
			'
			'Col_CdModeExtraction
			'
			Me.Col_CdModeExtraction.DataPropertyName = "ModeExtractionLibelle"
			DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
			Me.Col_CdModeExtraction.DefaultCellStyle = DataGridViewCellStyle3
			Me.Col_CdModeExtraction.FillWeight = 110.0!
			Me.Col_CdModeExtraction.HeaderText = "Mode de calcul"
			Me.Col_CdModeExtraction.Name = "Col_CdModeExtraction"
			Me.Col_CdModeExtraction.ReadOnly = True
			Me.Col_CdModeExtraction.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
			Me.Col_CdModeExtraction.Width = 110
			'
			'Col_DtEffectif
			'
			Me.Col_DtEffectif.DataPropertyName = "DateEffectif"
			DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
			DataGridViewCellStyle4.Format = "d"
			DataGridViewCellStyle4.NullValue = Nothing
			Me.Col_DtEffectif.DefaultCellStyle = DataGridViewCellStyle4
			Me.Col_DtEffectif.FillWeight = 80.0!
			Me.Col_DtEffectif.HeaderText = "Dt. Effectif"
			Me.Col_DtEffectif.Name = "Col_DtEffectif"
			Me.Col_DtEffectif.ReadOnly = True
			Me.Col_DtEffectif.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
			Me.Col_DtEffectif.Width = 80
			'
			'Col_DtExtraction
			'
			Me.Col_DtExtraction.DataPropertyName = "LibelleDateExtraction"
			DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
			DataGridViewCellStyle5.Format = "G"
			DataGridViewCellStyle5.NullValue = " "
			Me.Col_DtExtraction.DefaultCellStyle = DataGridViewCellStyle5
			Me.Col_DtExtraction.FillWeight = 120.0!
			Me.Col_DtExtraction.HeaderText = "Dt. Calcul"
			Me.Col_DtExtraction.Name = "Col_DtExtraction"
			Me.Col_DtExtraction.ReadOnly = True
			Me.Col_DtExtraction.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
			Me.Col_DtExtraction.Width = 120
			'
			'col_NombreBovinsLibelle
			'
			Me.col_NombreBovinsLibelle.DataPropertyName = "NombreBovinsLibelle"
			DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
			Me.col_NombreBovinsLibelle.DefaultCellStyle = DataGridViewCellStyle6
			Me.col_NombreBovinsLibelle.FillWeight = 40.0!
			Me.col_NombreBovinsLibelle.HeaderText = "Nb."
			Me.col_NombreBovinsLibelle.Name = "col_NombreBovinsLibelle"
			Me.col_NombreBovinsLibelle.ReadOnly = True
			Me.col_NombreBovinsLibelle.Width = 40
			'
			'dBind_Effectifs
			'
			Me.dBind_Effectifs.AllowNew = False
			Me.dBind_Effectifs.DataSource = GetType(Lordaren.Elevage.Objets.Statistiques.Effectif)
			'
			'Btn_Fermer
			'
			Me.Btn_Fermer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.Btn_Fermer.Location = New System.Drawing.Point(669, 481)
			Me.Btn_Fermer.Name = "Btn_Fermer"
			Me.Btn_Fermer.Size = New System.Drawing.Size(70, 27)
			Me.Btn_Fermer.TabIndex = 6
			Me.Btn_Fermer.Values.Image = CType(resources.GetObject("Btn_Fermer.Values.Image"), System.Drawing.Image)
			Me.Btn_Fermer.Values.Text = "Fermer"
			'
			'Btn_Supprimer
			'
			Me.Btn_Supprimer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.Btn_Supprimer.Enabled = False
			Me.Btn_Supprimer.Location = New System.Drawing.Point(464, 481)
			Me.Btn_Supprimer.Name = "Btn_Supprimer"
			Me.Btn_Supprimer.Size = New System.Drawing.Size(199, 27)
			Me.Btn_Supprimer.TabIndex = 7
			Me.Btn_Supprimer.Values.Image = CType(resources.GetObject("Btn_Supprimer.Values.Image"), System.Drawing.Image)
			Me.Btn_Supprimer.Values.Text = "Retirer les lignes sélectionnées"
			'
			'Btn_CalcEffectifs
			'
			Me.Btn_CalcEffectifs.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
			Me.Btn_CalcEffectifs.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
			Me.Btn_CalcEffectifs.Location = New System.Drawing.Point(60, 481)
			Me.Btn_CalcEffectifs.Name = "Btn_CalcEffectifs"
			Me.Btn_CalcEffectifs.Size = New System.Drawing.Size(138, 27)
			Me.Btn_CalcEffectifs.TabIndex = 3
			Me.Btn_CalcEffectifs.Values.Image = CType(resources.GetObject("Btn_CalcEffectifs.Values.Image"), System.Drawing.Image)
			Me.Btn_CalcEffectifs.Values.Text = "Calculer les effectifs"
			'
			'Btn_ExportXLS
			'
			Me.Btn_ExportXLS.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
			Me.Btn_ExportXLS.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
			Me.Btn_ExportXLS.Location = New System.Drawing.Point(204, 481)
			Me.Btn_ExportXLS.Name = "Btn_ExportXLS"
			Me.Btn_ExportXLS.Size = New System.Drawing.Size(140, 27)
			Me.Btn_ExportXLS.TabIndex = 4
			Me.Btn_ExportXLS.Values.Image = CType(resources.GetObject("Btn_ExportXLS.Values.Image"), System.Drawing.Image)
			Me.Btn_ExportXLS.Values.Text = "Exporter vers excel"
			'
			'Btn_Detail
			'
			Me.Btn_Detail.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
			Me.Btn_Detail.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
			Me.Btn_Detail.Location = New System.Drawing.Point(350, 481)
			Me.Btn_Detail.Name = "Btn_Detail"
			Me.Btn_Detail.Size = New System.Drawing.Size(107, 27)
			Me.Btn_Detail.TabIndex = 5
			Me.Btn_Detail.Values.Image = CType(resources.GetObject("Btn_Detail.Values.Image"), System.Drawing.Image)
			Me.Btn_Detail.Values.Text = "Voir le détail"
			'
			'KryptonGroup1
			'
			Me.KryptonGroup1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
						Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.KryptonGroup1.Location = New System.Drawing.Point(5, 7)
			Me.KryptonGroup1.Name = "KryptonGroup1"
			'
			'KryptonGroup1.Panel
			'
			Me.KryptonGroup1.Panel.Controls.Add(Me.dtPick_DtEffectif)
			Me.KryptonGroup1.Panel.Controls.Add(Me.KryptonLabel1)
			Me.KryptonGroup1.Panel.Controls.Add(Me.Btn_ResetListe)
			Me.KryptonGroup1.Panel.Controls.Add(Me.Btn_RechercherMasse)
			Me.KryptonGroup1.Panel.Controls.Add(Me.cmbModeExtraction)
			Me.KryptonGroup1.Panel.Controls.Add(Me.Btn_Ajouter)
			Me.KryptonGroup1.Panel.Controls.Add(Me.uChep_Cheptel)
			Me.KryptonGroup1.Panel.Controls.Add(Me.Lbl_Cheptel)
			Me.KryptonGroup1.Size = New System.Drawing.Size(734, 99)
			Me.KryptonGroup1.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
						Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
						Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
			Me.KryptonGroup1.StateCommon.Border.Rounding = 7
			Me.KryptonGroup1.TabIndex = 0
			'
			'dtPick_DtEffectif
			'
			Me.dtPick_DtEffectif.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.OpaqueInherit
			Me.dtPick_DtEffectif.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
			Me.dtPick_DtEffectif.LabelText = "Date de l'effectif"
			Me.dtPick_DtEffectif.Location = New System.Drawing.Point(3, 23)
			Me.dtPick_DtEffectif.MaxDate = New Date(9998, 12, 31, 0, 0, 0, 0)
			Me.dtPick_DtEffectif.MinDate = New Date(1753, 1, 1, 0, 0, 0, 0)
			Me.dtPick_DtEffectif.Name = "dtPick_DtEffectif"
			Me.dtPick_DtEffectif.Size = New System.Drawing.Size(196, 18)
			Me.dtPick_DtEffectif.TabIndex = 1
			'
			'KryptonLabel1
			'
			Me.KryptonLabel1.Location = New System.Drawing.Point(3, 3)
			Me.KryptonLabel1.Name = "KryptonLabel1"
			Me.KryptonLabel1.Size = New System.Drawing.Size(119, 16)
			Me.KryptonLabel1.TabIndex = 0
			Me.KryptonLabel1.Values.Text = "Paramètres généraux"
			'
			'KryptonGroup2
			'
			Me.KryptonGroup2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
						Or System.Windows.Forms.AnchorStyles.Left) _
						Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.KryptonGroup2.Location = New System.Drawing.Point(5, 112)
			Me.KryptonGroup2.Name = "KryptonGroup2"
			'
			'KryptonGroup2.Panel
			'
			Me.KryptonGroup2.Panel.Controls.Add(Me.dGrid_Effectifs)
			Me.KryptonGroup2.Panel.Controls.Add(Me.KryptonLabel2)
			Me.KryptonGroup2.Size = New System.Drawing.Size(734, 363)
			Me.KryptonGroup2.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
						Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
						Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
			Me.KryptonGroup2.StateCommon.Border.Rounding = 7
			Me.KryptonGroup2.TabIndex = 1
			'
			'KryptonLabel2
			'
			Me.KryptonLabel2.Location = New System.Drawing.Point(3, 3)
			Me.KryptonLabel2.Name = "KryptonLabel2"
			Me.KryptonLabel2.Size = New System.Drawing.Size(142, 16)
			Me.KryptonLabel2.TabIndex = 0
			Me.KryptonLabel2.Values.Text = "Liste des cheptels à traiter"
			'
			'MultiSelectCheptels
			'
			Me.MultiSelectCheptels.Location = New System.Drawing.Point(5, 481)
			Me.MultiSelectCheptels.MaximumSize = New System.Drawing.Size(50, 27)
			Me.MultiSelectCheptels.MinimumSize = New System.Drawing.Size(50, 27)
			Me.MultiSelectCheptels.Name = "MultiSelectCheptels"
			Me.MultiSelectCheptels.Size = New System.Drawing.Size(50, 27)
			Me.MultiSelectCheptels.TabIndex = 2
			'
			'ExtractEffectifParCategorie
			'
			Me.AcceptButton = Me.Btn_Ajouter
			Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
			Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
			Me.ClientSize = New System.Drawing.Size(742, 537)
			Me.Controls.Add(Me.MultiSelectCheptels)
			Me.Controls.Add(Me.KryptonGroup2)
			Me.Controls.Add(Me.KryptonGroup1)
			Me.Controls.Add(Me.Btn_Detail)
			Me.Controls.Add(Me.Btn_ExportXLS)
			Me.Controls.Add(Me.Btn_Fermer)
			Me.Controls.Add(Me.Btn_Supprimer)
			Me.Controls.Add(Me.Btn_CalcEffectifs)
			Me.Cursor = System.Windows.Forms.Cursors.Default
			Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
			Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
			Me.MaximizeBox = False
			Me.MinimizeBox = False
			Me.MinimumSize = New System.Drawing.Size(100, 105)
			Me.Name = "ExtractEffectifParCategorie"
			Me.ShowStatusStrip = True
			Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
			Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
			Me.Text = "Calcul - Effectif par catégorie - Extraction/Impression"
			Me.Controls.SetChildIndex(Me.Btn_CalcEffectifs, 0)
			Me.Controls.SetChildIndex(Me.Btn_Supprimer, 0)
			Me.Controls.SetChildIndex(Me.Btn_Fermer, 0)
			Me.Controls.SetChildIndex(Me.Btn_ExportXLS, 0)
			Me.Controls.SetChildIndex(Me.Btn_Detail, 0)
			Me.Controls.SetChildIndex(Me.KryptonGroup1, 0)
			Me.Controls.SetChildIndex(Me.KryptonGroup2, 0)
			Me.Controls.SetChildIndex(Me.MultiSelectCheptels, 0)
			CType(Me.uChep_Cheptel, System.ComponentModel.ISupportInitialize).EndInit()
			CType(Me.cmbModeExtraction, System.ComponentModel.ISupportInitialize).EndInit()
			CType(Me.dGrid_Effectifs, System.ComponentModel.ISupportInitialize).EndInit()
			CType(Me.dBind_Effectifs, System.ComponentModel.ISupportInitialize).EndInit()
			CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).EndInit()
			Me.KryptonGroup1.Panel.ResumeLayout(False)
			Me.KryptonGroup1.Panel.PerformLayout()
			CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).EndInit()
			Me.KryptonGroup1.ResumeLayout(False)
			CType(Me.dtPick_DtEffectif, System.ComponentModel.ISupportInitialize).EndInit()
			CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).EndInit()
			Me.KryptonGroup2.Panel.ResumeLayout(False)
			Me.KryptonGroup2.Panel.PerformLayout()
			CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).EndInit()
			Me.KryptonGroup2.ResumeLayout(False)
			CType(Me.MultiSelectCheptels, System.ComponentModel.ISupportInitialize).EndInit()
			Me.ResumeLayout(False)
			Me.PerformLayout()

		End Sub

		Private WithEvents dBind_Effectifs As System.Windows.Forms.BindingSource
		Private WithEvents dGrid_Effectifs As GallaTor.Winforms.Krypton.Controls.DataGridView
		Private WithEvents cmbModeExtraction As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
		Private WithEvents Btn_Fermer As ComponentFactory.Krypton.Toolkit.KryptonButton
		Private WithEvents Btn_Supprimer As ComponentFactory.Krypton.Toolkit.KryptonButton
		Private WithEvents Btn_CalcEffectifs As ComponentFactory.Krypton.Toolkit.KryptonButton
		Private WithEvents Lbl_Cheptel As ComponentFactory.Krypton.Toolkit.KryptonLabel
		Private WithEvents uChep_Cheptel As Lordaren.Winforms.Krypton.Controls.TiersSelector
		Private WithEvents Btn_Ajouter As ComponentFactory.Krypton.Toolkit.KryptonButton
		Private WithEvents Btn_ExportXLS As ComponentFactory.Krypton.Toolkit.KryptonButton
		Private WithEvents Btn_RechercherMasse As ComponentFactory.Krypton.Toolkit.KryptonButton
		Private WithEvents Btn_ResetListe As ComponentFactory.Krypton.Toolkit.KryptonButton
		Private WithEvents dial_SaveXls As System.Windows.Forms.SaveFileDialog
		Private WithEvents Btn_Detail As ComponentFactory.Krypton.Toolkit.KryptonButton
		Private WithEvents KryptonGroup1 As ComponentFactory.Krypton.Toolkit.KryptonGroup
		Private WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
		Private WithEvents KryptonGroup2 As ComponentFactory.Krypton.Toolkit.KryptonGroup
		Private WithEvents KryptonLabel2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
		Private WithEvents MultiSelectCheptels As GallaTor.Winforms.Krypton.Controls.MultiSelect
		Private WithEvents dtPick_DtEffectif As GallaTor.Winforms.Krypton.Controls.LabeledDateSelector
		Private WithEvents Col_Selected As System.Windows.Forms.DataGridViewCheckBoxColumn
		Private WithEvents Col_NumCheptel As System.Windows.Forms.DataGridViewTextBoxColumn
		Private WithEvents Col_Cheptel_NomEleveur As System.Windows.Forms.DataGridViewTextBoxColumn
		Private WithEvents Col_CdModeExtraction As System.Windows.Forms.DataGridViewTextBoxColumn
		Private WithEvents Col_DtEffectif As System.Windows.Forms.DataGridViewTextBoxColumn
		Private WithEvents Col_DtExtraction As System.Windows.Forms.DataGridViewTextBoxColumn
		Private WithEvents col_NombreBovinsLibelle As System.Windows.Forms.DataGridViewTextBoxColumn

	End Class
End Namespace
