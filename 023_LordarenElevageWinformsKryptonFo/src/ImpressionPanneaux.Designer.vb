<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public NotInheritable Class ImpressionPanneaux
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
    Me.components = New System.ComponentModel.Container()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ImpressionPanneaux))
    Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Me.ctlAnnee = New GallaTor.Winforms.Krypton.Controls.AnneeSelector()
    Me.Btn_AjouterBovin = New ComponentFactory.Krypton.Toolkit.KryptonButton()
    Me.Lbl_OR = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
    Me.Lbl_Line = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
    Me.cmbSection = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
    Me.cmbGroupe = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
    Me.Lbl_NumBovin = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
    Me.Btn_AjouterGrp = New ComponentFactory.Krypton.Toolkit.KryptonButton()
    Me.cmbEvenement = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
    Me.Btn_Fermer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
    Me.Btn_Supprimer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
    Me.dGridListeBovins = New GallaTor.Winforms.Krypton.Controls.DataGridView()
    Me.Col_Select = New System.Windows.Forms.DataGridViewCheckBoxColumn()
    Me.Col_NumOrdre = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.Col_Bovin = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.Col_Race = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.Col_Categorie = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.Col_Section = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.Col_NumeroCheptelDetenteur = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.Col_NomComplet = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.Col_Commune = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.dBindListeBovins = New System.Windows.Forms.BindingSource(Me.components)
    Me.Btn_Print = New ComponentFactory.Krypton.Toolkit.KryptonButton()
    Me.KryptonGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
    Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
    Me.Ubov = New Lordaren.Elevage.Winforms.Krypton.Controls.Belterex.BovinSelector()
    Me.KryptonGroup2 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
    Me.Btn_Save = New ComponentFactory.Krypton.Toolkit.KryptonButton()
    Me.MultiSelectBovins = New GallaTor.Winforms.Krypton.Controls.MultiSelect()
    Me.KryptonLabel2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
    CType(Me.ctlAnnee, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.cmbSection, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.cmbGroupe, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.cmbEvenement, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.dGridListeBovins, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.dBindListeBovins, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.KryptonGroup1.Panel.SuspendLayout()
    Me.KryptonGroup1.SuspendLayout()
    CType(Me.Ubov, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.KryptonGroup2.Panel.SuspendLayout()
    Me.KryptonGroup2.SuspendLayout()
    CType(Me.MultiSelectBovins, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'ctlAnnee
    '
    Me.ctlAnnee.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
    Me.ctlAnnee.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.ctlAnnee.Location = New System.Drawing.Point(9, 33)
    Me.ctlAnnee.Name = "ctlAnnee"
    Me.ctlAnnee.Size = New System.Drawing.Size(97, 18)
    Me.ctlAnnee.TabIndex = 14
    '
    'Btn_AjouterBovin
    '
    Me.Btn_AjouterBovin.Enabled = False
    Me.Btn_AjouterBovin.Location = New System.Drawing.Point(363, 127)
    Me.Btn_AjouterBovin.Name = "Btn_AjouterBovin"
    Me.Btn_AjouterBovin.Size = New System.Drawing.Size(130, 26)
    Me.Btn_AjouterBovin.TabIndex = 13
    Me.Btn_AjouterBovin.Values.Image = CType(resources.GetObject("Btn_AjouterBovin.Values.Image"), System.Drawing.Image)
    Me.Btn_AjouterBovin.Values.Text = "Ajouter le bovin"
    '
    'Lbl_OR
    '
    Me.Lbl_OR.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Lbl_OR.Location = New System.Drawing.Point(200, 100)
    Me.Lbl_OR.Name = "Lbl_OR"
    Me.Lbl_OR.Size = New System.Drawing.Size(43, 26)
    Me.Lbl_OR.StateCommon.ShortText.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Lbl_OR.TabIndex = 10
    Me.Lbl_OR.Values.Text = "OU"
    '
    'Lbl_Line
    '
    Me.Lbl_Line.Location = New System.Drawing.Point(153, 57)
    Me.Lbl_Line.Name = "Lbl_Line"
    Me.Lbl_Line.Size = New System.Drawing.Size(204, 16)
    Me.Lbl_Line.TabIndex = 4
    Me.Lbl_Line.Values.Text = "_______________________________"
    '
    'cmbSection
    '
    Me.cmbSection.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cmbSection.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
    Me.cmbSection.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmbSection.Location = New System.Drawing.Point(254, 79)
    Me.cmbSection.Name = "cmbSection"
    Me.cmbSection.Size = New System.Drawing.Size(378, 18)
    Me.cmbSection.TabIndex = 8
    Me.cmbSection.Titre = "Section"
    '
    'cmbGroupe
    '
    Me.cmbGroupe.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
    Me.cmbGroupe.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmbGroupe.Location = New System.Drawing.Point(9, 79)
    Me.cmbGroupe.Name = "cmbGroupe"
    Me.cmbGroupe.Size = New System.Drawing.Size(239, 18)
    Me.cmbGroupe.TabIndex = 6
    Me.cmbGroupe.Titre = "Groupe"
    '
    'Lbl_NumBovin
    '
    Me.Lbl_NumBovin.Location = New System.Drawing.Point(179, 131)
    Me.Lbl_NumBovin.Name = "Lbl_NumBovin"
    Me.Lbl_NumBovin.Size = New System.Drawing.Size(69, 16)
    Me.Lbl_NumBovin.TabIndex = 11
    Me.Lbl_NumBovin.Values.Text = "N° du bovin"
    '
    'Btn_AjouterGrp
    '
    Me.Btn_AjouterGrp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Btn_AjouterGrp.Enabled = False
    Me.Btn_AjouterGrp.Location = New System.Drawing.Point(638, 75)
    Me.Btn_AjouterGrp.Name = "Btn_AjouterGrp"
    Me.Btn_AjouterGrp.Size = New System.Drawing.Size(130, 26)
    Me.Btn_AjouterGrp.TabIndex = 9
    Me.Btn_AjouterGrp.Values.Image = CType(resources.GetObject("Btn_AjouterGrp.Values.Image"), System.Drawing.Image)
    Me.Btn_AjouterGrp.Values.Text = "Ajouter les bovins"
    '
    'cmbEvenement
    '
    Me.cmbEvenement.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.cmbEvenement.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
    Me.cmbEvenement.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmbEvenement.Location = New System.Drawing.Point(113, 33)
    Me.cmbEvenement.Name = "cmbEvenement"
    Me.cmbEvenement.Size = New System.Drawing.Size(655, 18)
    Me.cmbEvenement.TabIndex = 3
    Me.cmbEvenement.Titre = "Manifestation"
    '
    'Btn_Fermer
    '
    Me.Btn_Fermer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Btn_Fermer.Location = New System.Drawing.Point(698, 227)
    Me.Btn_Fermer.Name = "Btn_Fermer"
    Me.Btn_Fermer.Size = New System.Drawing.Size(70, 26)
    Me.Btn_Fermer.TabIndex = 6
    Me.Btn_Fermer.Values.Image = CType(resources.GetObject("Btn_Fermer.Values.Image"), System.Drawing.Image)
    Me.Btn_Fermer.Values.Text = "Fermer"
    '
    'Btn_Supprimer
    '
    Me.Btn_Supprimer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.Btn_Supprimer.Enabled = False
    Me.Btn_Supprimer.Location = New System.Drawing.Point(3, 227)
    Me.Btn_Supprimer.Name = "Btn_Supprimer"
    Me.Btn_Supprimer.Size = New System.Drawing.Size(189, 26)
    Me.Btn_Supprimer.TabIndex = 5
    Me.Btn_Supprimer.Values.Image = CType(resources.GetObject("Btn_Supprimer.Values.Image"), System.Drawing.Image)
    Me.Btn_Supprimer.Values.Text = "Supprimer ce bovin de la liste"
    '
    'dGridListeBovins
    '
    Me.dGridListeBovins.AllowUserToAddRows = False
    Me.dGridListeBovins.AllowUserToDeleteRows = False
    Me.dGridListeBovins.AllowUserToResizeRows = False
    DataGridViewCellStyle1.BackColor = System.Drawing.Color.White
    DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(198, Byte), Integer))
    DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.White
    Me.dGridListeBovins.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
    Me.dGridListeBovins.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.dGridListeBovins.AutoGenerateColumns = False
    Me.dGridListeBovins.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_Select, Me.Col_NumOrdre, Me.Col_Bovin, Me.Col_Race, Me.Col_Categorie, Me.Col_Section, Me.Col_NumeroCheptelDetenteur, Me.Col_NomComplet, Me.Col_Commune})
    Me.dGridListeBovins.DataSource = Me.dBindListeBovins
    Me.dGridListeBovins.DisableContextMenu = False
    Me.dGridListeBovins.DisableTopLeftMenu = False
    Me.dGridListeBovins.Location = New System.Drawing.Point(3, 33)
    Me.dGridListeBovins.MultiSelect = False
    Me.dGridListeBovins.Name = "dGridListeBovins"
    Me.dGridListeBovins.RowHeadersVisible = False
    DataGridViewCellStyle2.BackColor = System.Drawing.Color.FromArgb(CType(CType(181, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(254, Byte), Integer))
    DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(198, Byte), Integer))
    DataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.White
    Me.dGridListeBovins.RowsDefaultCellStyle = DataGridViewCellStyle2
    Me.dGridListeBovins.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
    Me.dGridListeBovins.Size = New System.Drawing.Size(765, 155)
    Me.dGridListeBovins.TabIndex = 1
    '
    'Col_Select
    '
    Me.Col_Select.DataPropertyName = "Selected"
    Me.Col_Select.FillWeight = 20.0!
    Me.Col_Select.HeaderText = "*"
    Me.Col_Select.Name = "Col_Select"
    Me.Col_Select.Width = 20
    '
    'Col_NumOrdre
    '
    Me.Col_NumOrdre.DataPropertyName = "NumeroOrdre"
    DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
    Me.Col_NumOrdre.DefaultCellStyle = DataGridViewCellStyle3
    Me.Col_NumOrdre.FillWeight = 50.0!
    Me.Col_NumOrdre.HeaderText = "N°"
    Me.Col_NumOrdre.Name = "Col_NumOrdre"
    Me.Col_NumOrdre.ReadOnly = True
    Me.Col_NumOrdre.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
    Me.Col_NumOrdre.Width = 50
    '
    'Col_Bovin
    '
    Me.Col_Bovin.DataPropertyName = "NumeroBovinComplet"
    Me.Col_Bovin.HeaderText = "Bovin"
    Me.Col_Bovin.Name = "Col_Bovin"
    Me.Col_Bovin.ReadOnly = True
    Me.Col_Bovin.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
    Me.Col_Bovin.Width = 120
    '
    'Col_Race
    '
    Me.Col_Race.DataPropertyName = "CodeRaceSujet"
    DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
    Me.Col_Race.DefaultCellStyle = DataGridViewCellStyle4
    Me.Col_Race.FillWeight = 40.0!
    Me.Col_Race.HeaderText = "Race"
    Me.Col_Race.Name = "Col_Race"
    Me.Col_Race.ReadOnly = True
    Me.Col_Race.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
    Me.Col_Race.Width = 40
    '
    'Col_Categorie
    '
    Me.Col_Categorie.DataPropertyName = "LibelleCategorie"
    Me.Col_Categorie.FillWeight = 90.0!
    Me.Col_Categorie.HeaderText = "Catégorie"
    Me.Col_Categorie.Name = "Col_Categorie"
    Me.Col_Categorie.ReadOnly = True
    Me.Col_Categorie.Width = 90
    '
    'Col_Section
    '
    Me.Col_Section.DataPropertyName = "LibelleSection"
    Me.Col_Section.FillWeight = 140.0!
    Me.Col_Section.HeaderText = "Section"
    Me.Col_Section.Name = "Col_Section"
    Me.Col_Section.ReadOnly = True
    Me.Col_Section.Width = 140
    '
    'Col_NumeroCheptelDetenteur
    '
    Me.Col_NumeroCheptelDetenteur.DataPropertyName = "NumeroCheptelDetenteur"
    DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
    Me.Col_NumeroCheptelDetenteur.DefaultCellStyle = DataGridViewCellStyle5
    Me.Col_NumeroCheptelDetenteur.HeaderText = "Cheptel"
    Me.Col_NumeroCheptelDetenteur.Name = "Col_NumeroCheptelDetenteur"
    Me.Col_NumeroCheptelDetenteur.Width = 80
    '
    'Col_NomComplet
    '
    Me.Col_NomComplet.DataPropertyName = "NomComplet"
    Me.Col_NomComplet.HeaderText = "Nom éleveur"
    Me.Col_NomComplet.Name = "Col_NomComplet"
    Me.Col_NomComplet.Width = 200
    '
    'Col_Commune
    '
    Me.Col_Commune.DataPropertyName = "Commune"
    Me.Col_Commune.HeaderText = "Commune"
    Me.Col_Commune.Name = "Col_Commune"
    Me.Col_Commune.Width = 200
    '
    'dBindListeBovins
    '
    Me.dBindListeBovins.AllowNew = False
    Me.dBindListeBovins.DataSource = GetType(Global.Lordaren.Elevage.Objets.ManifElevage.BovinPresente)
    '
    'Btn_Print
    '
    Me.Btn_Print.Anchor = System.Windows.Forms.AnchorStyles.Bottom
    Me.Btn_Print.Location = New System.Drawing.Point(240, 194)
    Me.Btn_Print.Name = "Btn_Print"
    Me.Btn_Print.Size = New System.Drawing.Size(290, 27)
    Me.Btn_Print.TabIndex = 2
    Me.Btn_Print.Values.Image = CType(resources.GetObject("Btn_Print.Values.Image"), System.Drawing.Image)
    Me.Btn_Print.Values.Text = "Editer les panneaux des bovins sélectionnés"
    '
    'KryptonGroup1
    '
    Me.KryptonGroup1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.KryptonGroup1.Location = New System.Drawing.Point(0, 2)
    Me.KryptonGroup1.Name = "KryptonGroup1"
    '
    'KryptonGroup1.Panel
    '
    Me.KryptonGroup1.Panel.Controls.Add(Me.ctlAnnee)
    Me.KryptonGroup1.Panel.Controls.Add(Me.KryptonLabel1)
    Me.KryptonGroup1.Panel.Controls.Add(Me.Btn_AjouterBovin)
    Me.KryptonGroup1.Panel.Controls.Add(Me.Lbl_Line)
    Me.KryptonGroup1.Panel.Controls.Add(Me.Lbl_OR)
    Me.KryptonGroup1.Panel.Controls.Add(Me.cmbEvenement)
    Me.KryptonGroup1.Panel.Controls.Add(Me.cmbSection)
    Me.KryptonGroup1.Panel.Controls.Add(Me.Btn_AjouterGrp)
    Me.KryptonGroup1.Panel.Controls.Add(Me.Lbl_NumBovin)
    Me.KryptonGroup1.Panel.Controls.Add(Me.Ubov)
    Me.KryptonGroup1.Panel.Controls.Add(Me.cmbGroupe)
    Me.KryptonGroup1.Size = New System.Drawing.Size(777, 165)
    Me.KryptonGroup1.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
    Me.KryptonGroup1.StateCommon.Border.Rounding = 7
    Me.KryptonGroup1.TabIndex = 2
    '
    'KryptonLabel1
    '
    Me.KryptonLabel1.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
    Me.KryptonLabel1.Location = New System.Drawing.Point(3, 3)
    Me.KryptonLabel1.Name = "KryptonLabel1"
    Me.KryptonLabel1.Size = New System.Drawing.Size(245, 24)
    Me.KryptonLabel1.TabIndex = 0
    Me.KryptonLabel1.Values.Text = "Sélection de la manifestation"
    '
    'Ubov
    '
    Me.Ubov.AllowLetterInNumBovin = False
    Me.Ubov.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
    Me.Ubov.Bovin = CType(resources.GetObject("Ubov.Bovin"), Global.Lordaren.Elevage.Objets.Belterex.IdentifiantBovin)
    Me.Ubov.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Ubov.Location = New System.Drawing.Point(254, 130)
    Me.Ubov.Name = "Ubov"
    Me.Ubov.NumeroBovinEnabled = True
    Me.Ubov.PaysBovinEnabled = True
    Me.Ubov.Size = New System.Drawing.Size(103, 21)
    Me.Ubov.TabIndex = 12
    '
    'KryptonGroup2
    '
    Me.KryptonGroup2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.KryptonGroup2.Location = New System.Drawing.Point(0, 173)
    Me.KryptonGroup2.Name = "KryptonGroup2"
    '
    'KryptonGroup2.Panel
    '
    Me.KryptonGroup2.Panel.Controls.Add(Me.Btn_Save)
    Me.KryptonGroup2.Panel.Controls.Add(Me.MultiSelectBovins)
    Me.KryptonGroup2.Panel.Controls.Add(Me.KryptonLabel2)
    Me.KryptonGroup2.Panel.Controls.Add(Me.Btn_Supprimer)
    Me.KryptonGroup2.Panel.Controls.Add(Me.dGridListeBovins)
    Me.KryptonGroup2.Panel.Controls.Add(Me.Btn_Fermer)
    Me.KryptonGroup2.Panel.Controls.Add(Me.Btn_Print)
    Me.KryptonGroup2.Size = New System.Drawing.Size(777, 267)
    Me.KryptonGroup2.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
    Me.KryptonGroup2.StateCommon.Border.Rounding = 7
    Me.KryptonGroup2.TabIndex = 3
    '
    'Btn_Save
    '
    Me.Btn_Save.Anchor = System.Windows.Forms.AnchorStyles.Bottom
    Me.Btn_Save.Location = New System.Drawing.Point(240, 226)
    Me.Btn_Save.Name = "Btn_Save"
    Me.Btn_Save.Size = New System.Drawing.Size(290, 27)
    Me.Btn_Save.TabIndex = 3
    Me.Btn_Save.Values.Image = CType(resources.GetObject("Btn_Save.Values.Image"), System.Drawing.Image)
    Me.Btn_Save.Values.Text = "Enregistrer les panneaux des bovins sélectionnés"
    '
    'MultiSelectBovins
    '
    Me.MultiSelectBovins.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.MultiSelectBovins.Location = New System.Drawing.Point(3, 194)
    Me.MultiSelectBovins.MaximumSize = New System.Drawing.Size(50, 27)
    Me.MultiSelectBovins.MinimumSize = New System.Drawing.Size(50, 27)
    Me.MultiSelectBovins.Name = "MultiSelectBovins"
    Me.MultiSelectBovins.Size = New System.Drawing.Size(50, 27)
    Me.MultiSelectBovins.TabIndex = 4
    '
    'KryptonLabel2
    '
    Me.KryptonLabel2.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
    Me.KryptonLabel2.Location = New System.Drawing.Point(3, 3)
    Me.KryptonLabel2.Name = "KryptonLabel2"
    Me.KryptonLabel2.Size = New System.Drawing.Size(142, 24)
    Me.KryptonLabel2.TabIndex = 0
    Me.KryptonLabel2.Values.Text = "Liste des bovins"
    '
    'ImpressionPanneaux
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(778, 465)
    Me.Controls.Add(Me.KryptonGroup2)
    Me.Controls.Add(Me.KryptonGroup1)
    Me.Cursor = System.Windows.Forms.Cursors.Default
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.MinimumSize = New System.Drawing.Size(546, 458)
    Me.Name = "ImpressionPanneaux"
    Me.ShowStatusStrip = True
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "Concours - Edition des panneaux"
    Me.Controls.SetChildIndex(Me.KryptonGroup1, 0)
    Me.Controls.SetChildIndex(Me.KryptonGroup2, 0)
    CType(Me.ctlAnnee, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.cmbSection, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.cmbGroupe, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.cmbEvenement, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.dGridListeBovins, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.dBindListeBovins, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).EndInit()
    Me.KryptonGroup1.Panel.ResumeLayout(False)
    Me.KryptonGroup1.Panel.PerformLayout()
    CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).EndInit()
    Me.KryptonGroup1.ResumeLayout(False)
    CType(Me.Ubov, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).EndInit()
    Me.KryptonGroup2.Panel.ResumeLayout(False)
    Me.KryptonGroup2.Panel.PerformLayout()
    CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).EndInit()
    Me.KryptonGroup2.ResumeLayout(False)
    CType(Me.MultiSelectBovins, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents Lbl_NumBovin As ComponentFactory.Krypton.Toolkit.KryptonLabel
  Friend WithEvents Btn_AjouterGrp As ComponentFactory.Krypton.Toolkit.KryptonButton
  Friend WithEvents cmbEvenement As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
  Friend WithEvents Btn_Print As ComponentFactory.Krypton.Toolkit.KryptonButton
  Friend WithEvents EDEQueryDataSetBindingSource As System.Windows.Forms.BindingSource
  Friend WithEvents RefANNEEBindingSource As System.Windows.Forms.BindingSource
  Friend WithEvents Btn_Fermer As ComponentFactory.Krypton.Toolkit.KryptonButton
  Friend WithEvents Btn_Supprimer As ComponentFactory.Krypton.Toolkit.KryptonButton
  Friend WithEvents cmbSection As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
  Friend WithEvents cmbGroupe As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
  Friend WithEvents Ubov As Lordaren.Elevage.Winforms.Krypton.Controls.Belterex.BovinSelector
  Friend WithEvents Btn_AjouterBovin As ComponentFactory.Krypton.Toolkit.KryptonButton
  Friend WithEvents Lbl_OR As ComponentFactory.Krypton.Toolkit.KryptonLabel
  Friend WithEvents Lbl_Line As ComponentFactory.Krypton.Toolkit.KryptonLabel
  Friend WithEvents dGridListeBovins As GallaTor.Winforms.Krypton.Controls.DataGridView
  Friend WithEvents dBindListeBovins As BindingSource
  Friend WithEvents ctlAnnee As GallaTor.Winforms.Krypton.Controls.AnneeSelector
  Friend WithEvents KryptonGroup1 As ComponentFactory.Krypton.Toolkit.KryptonGroup
  Friend WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
  Friend WithEvents KryptonGroup2 As ComponentFactory.Krypton.Toolkit.KryptonGroup
  Friend WithEvents KryptonLabel2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
  Friend WithEvents MultiSelectBovins As GallaTor.Winforms.Krypton.Controls.MultiSelect
  Friend WithEvents Col_Select As DataGridViewCheckBoxColumn
  Friend WithEvents Col_NumOrdre As DataGridViewTextBoxColumn
  Friend WithEvents Col_Bovin As DataGridViewTextBoxColumn
  Friend WithEvents Col_Race As DataGridViewTextBoxColumn
  Friend WithEvents Col_Categorie As DataGridViewTextBoxColumn
  Friend WithEvents Col_Section As DataGridViewTextBoxColumn
  Friend WithEvents Col_NumeroCheptelDetenteur As DataGridViewTextBoxColumn
  Friend WithEvents Col_NomComplet As DataGridViewTextBoxColumn
  Friend WithEvents Col_Commune As DataGridViewTextBoxColumn
  Friend WithEvents Btn_Save As ComponentFactory.Krypton.Toolkit.KryptonButton
End Class
