Namespace Elevage.Winforms.Krypton.Forms.Statistiques
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("WinformsGenerator", "1.0.0.0")> _
Partial Public NotInheritable Class VisuStatsHorsDelai
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
      Me.components = New System.ComponentModel.Container()
      Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(VisuStatsHorsDelai))
      Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
      Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
      Me.Btn_Fermer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
      Me.KryptonGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
      Me.Btn_Rechercher = New ComponentFactory.Krypton.Toolkit.KryptonButton()
      Me.lblCheptel = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
      Me.ucCheptel = New Lordaren.Winforms.Krypton.Controls.TiersSelector()
      Me.cmbTypeMvtSorties = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
      Me.txtNumDelai = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
      Me.ckSorties = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
      Me.ckEntrees = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
      Me.cmbTypeMvtEntrees = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
      Me.cmbPeriode = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
      Me.KryptonLabel2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
      Me.KryptonLabel3 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
      Me.KryptonGroup2 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
      Me.btnEffacerMvt = New ComponentFactory.Krypton.Toolkit.KryptonButton()
      Me.dGridMvt = New GallaTor.Winforms.Krypton.Controls.DataGridView()
      Me.NumeroCheptel = New System.Windows.Forms.DataGridViewTextBoxColumn()
      Me.NumeroBovin = New System.Windows.Forms.DataGridViewTextBoxColumn()
      Me.DateEntree = New System.Windows.Forms.DataGridViewTextBoxColumn()
      Me.CauseEntree = New System.Windows.Forms.DataGridViewTextBoxColumn()
      Me.DateNotificationEntree = New System.Windows.Forms.DataGridViewTextBoxColumn()
      Me.DelaiEntree = New System.Windows.Forms.DataGridViewTextBoxColumn()
      Me.DateSortie = New System.Windows.Forms.DataGridViewTextBoxColumn()
      Me.CauseSortie = New System.Windows.Forms.DataGridViewTextBoxColumn()
      Me.DateNotificationSortie = New System.Windows.Forms.DataGridViewTextBoxColumn()
      Me.DelaiSortie = New System.Windows.Forms.DataGridViewTextBoxColumn()
      Me.dBindMvts = New System.Windows.Forms.BindingSource(Me.components)
      Me.KryptonLabel5 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
      Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
      CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.KryptonGroup1.Panel.SuspendLayout()
      Me.KryptonGroup1.SuspendLayout()
      CType(Me.ucCheptel, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.cmbTypeMvtSorties, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.txtNumDelai, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.cmbTypeMvtEntrees, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.cmbPeriode, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.KryptonGroup2.Panel.SuspendLayout()
      Me.KryptonGroup2.SuspendLayout()
      CType(Me.dGridMvt, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.dBindMvts, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.SuspendLayout()
      '
      'KryptonLabel1
      '
      Me.KryptonLabel1.Location = New System.Drawing.Point(9, 31)
      Me.KryptonLabel1.Name = "KryptonLabel1"
      Me.KryptonLabel1.Size = New System.Drawing.Size(96, 16)
      Me.KryptonLabel1.TabIndex = 6
      Me.KryptonLabel1.Values.Text = "Type d'extraction"
      '
      'Btn_Fermer
      '
      Me.Btn_Fermer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.Btn_Fermer.Location = New System.Drawing.Point(780, 27)
      Me.Btn_Fermer.Name = "Btn_Fermer"
      Me.Btn_Fermer.Size = New System.Drawing.Size(92, 25)
      Me.Btn_Fermer.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
      Me.Btn_Fermer.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
      Me.Btn_Fermer.TabIndex = 10
      Me.Btn_Fermer.Values.Image = CType(resources.GetObject("Btn_Fermer.Values.Image"), System.Drawing.Image)
      Me.Btn_Fermer.Values.Text = "Fermer"
      '
      'KryptonGroup1
      '
      Me.KryptonGroup1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.KryptonGroup1.Location = New System.Drawing.Point(3, 86)
      Me.KryptonGroup1.Name = "KryptonGroup1"
      '
      'KryptonGroup1.Panel
      '
      Me.KryptonGroup1.Panel.Controls.Add(Me.Btn_Rechercher)
      Me.KryptonGroup1.Panel.Controls.Add(Me.lblCheptel)
      Me.KryptonGroup1.Panel.Controls.Add(Me.ucCheptel)
      Me.KryptonGroup1.Panel.Controls.Add(Me.cmbTypeMvtSorties)
      Me.KryptonGroup1.Panel.Controls.Add(Me.txtNumDelai)
      Me.KryptonGroup1.Panel.Controls.Add(Me.ckSorties)
      Me.KryptonGroup1.Panel.Controls.Add(Me.ckEntrees)
      Me.KryptonGroup1.Panel.Controls.Add(Me.cmbTypeMvtEntrees)
      Me.KryptonGroup1.Panel.Controls.Add(Me.cmbPeriode)
      Me.KryptonGroup1.Panel.Controls.Add(Me.KryptonLabel2)
      Me.KryptonGroup1.Panel.Controls.Add(Me.Btn_Fermer)
      Me.KryptonGroup1.Size = New System.Drawing.Size(884, 100)
      Me.KryptonGroup1.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
      Me.KryptonGroup1.StateCommon.Border.Rounding = 7
      Me.KryptonGroup1.TabIndex = 0
      '
      'Btn_Rechercher
      '
      Me.Btn_Rechercher.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.Btn_Rechercher.Location = New System.Drawing.Point(780, 58)
      Me.Btn_Rechercher.Name = "Btn_Rechercher"
      Me.Btn_Rechercher.Size = New System.Drawing.Size(92, 25)
      Me.Btn_Rechercher.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
      Me.Btn_Rechercher.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
      Me.Btn_Rechercher.TabIndex = 9
      Me.Btn_Rechercher.Values.Image = CType(resources.GetObject("Btn_Rechercher.Values.Image"), System.Drawing.Image)
      Me.Btn_Rechercher.Values.Text = "Rechercher"
      '
      'lblCheptel
      '
      Me.lblCheptel.Location = New System.Drawing.Point(9, 37)
      Me.lblCheptel.Name = "lblCheptel"
      Me.lblCheptel.Size = New System.Drawing.Size(49, 16)
      Me.lblCheptel.TabIndex = 1
      Me.lblCheptel.Values.Text = "Cheptel"
      '
      'ucCheptel
      '
      Me.ucCheptel.AllowedTiers = Lordaren.InterServices.Objets.TiersFilterMode.Cheptel
      Me.ucCheptel.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
      Me.ucCheptel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.ucCheptel.Location = New System.Drawing.Point(64, 37)
      Me.ucCheptel.Name = "ucCheptel"
      Me.ucCheptel.NumeroTiers = CType(resources.GetObject("ucCheptel.NumeroTiers"), Lordaren.InterServices.Objets.IdentifiantTiers)
      Me.ucCheptel.Size = New System.Drawing.Size(120, 20)
      Me.ucCheptel.TabIndex = 2
      '
      'cmbTypeMvtSorties
      '
      Me.cmbTypeMvtSorties.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.cmbTypeMvtSorties.BackColor = System.Drawing.Color.White
      Me.cmbTypeMvtSorties.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
      Me.cmbTypeMvtSorties.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.cmbTypeMvtSorties.Location = New System.Drawing.Point(406, 63)
      Me.cmbTypeMvtSorties.Name = "cmbTypeMvtSorties"
      Me.cmbTypeMvtSorties.ShowLabel = False
      Me.cmbTypeMvtSorties.Size = New System.Drawing.Size(126, 18)
      Me.cmbTypeMvtSorties.TabIndex = 8
      Me.cmbTypeMvtSorties.Titre = "Type mouvement"
      '
      'txtNumDelai
      '
      Me.txtNumDelai.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
      Me.txtNumDelai.ContentBackColor = System.Drawing.Color.Empty
      Me.txtNumDelai.ErrorContentBackColor = System.Drawing.Color.LightSalmon
      Me.txtNumDelai.ErrorTextColor = System.Drawing.Color.Red
      Me.txtNumDelai.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.txtNumDelai.LabelText = "Délai minimum (en jours)"
      Me.txtNumDelai.Location = New System.Drawing.Point(571, 36)
      Me.txtNumDelai.Margin = New System.Windows.Forms.Padding(0)
      Me.txtNumDelai.MaximumValue = New Decimal(New Integer() {-1, -1, -1, 0})
      Me.txtNumDelai.MinimumValue = New Decimal(New Integer() {-1, -1, -1, -2147483648})
      Me.txtNumDelai.Name = "txtNumDelai"
      Me.txtNumDelai.ShowZero = True
      Me.txtNumDelai.Size = New System.Drawing.Size(188, 20)
      Me.txtNumDelai.TabIndex = 4
      Me.txtNumDelai.TextColor = System.Drawing.Color.Empty
      Me.txtNumDelai.Value = New Decimal(New Integer() {8, 0, 0, 0})
      '
      'ckSorties
      '
      Me.ckSorties.Location = New System.Drawing.Point(304, 64)
      Me.ckSorties.Name = "ckSorties"
      Me.ckSorties.Size = New System.Drawing.Size(96, 16)
      Me.ckSorties.TabIndex = 7
      Me.ckSorties.Values.Text = "Voir les sorties"
      '
      'ckEntrees
      '
      Me.ckEntrees.Checked = True
      Me.ckEntrees.Location = New System.Drawing.Point(9, 64)
      Me.ckEntrees.Name = "ckEntrees"
      Me.ckEntrees.Size = New System.Drawing.Size(101, 16)
      Me.ckEntrees.TabIndex = 5
      Me.ckEntrees.Values.Text = "Voir les entrées"
      '
      'cmbTypeMvtEntrees
      '
      Me.cmbTypeMvtEntrees.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.cmbTypeMvtEntrees.BackColor = System.Drawing.Color.White
      Me.cmbTypeMvtEntrees.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
      Me.cmbTypeMvtEntrees.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.cmbTypeMvtEntrees.Location = New System.Drawing.Point(116, 63)
      Me.cmbTypeMvtEntrees.Name = "cmbTypeMvtEntrees"
      Me.cmbTypeMvtEntrees.ShowLabel = False
      Me.cmbTypeMvtEntrees.Size = New System.Drawing.Size(126, 18)
      Me.cmbTypeMvtEntrees.TabIndex = 6
      Me.cmbTypeMvtEntrees.Titre = "Type mouvement"
      '
      'cmbPeriode
      '
      Me.cmbPeriode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.cmbPeriode.BackColor = System.Drawing.Color.White
      Me.cmbPeriode.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
      Me.cmbPeriode.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.cmbPeriode.Location = New System.Drawing.Point(190, 36)
      Me.cmbPeriode.Name = "cmbPeriode"
      Me.cmbPeriode.Size = New System.Drawing.Size(375, 18)
      Me.cmbPeriode.TabIndex = 3
      Me.cmbPeriode.Titre = "Période de calcul Suivi Qualité"
      '
      'KryptonLabel2
      '
      Me.KryptonLabel2.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitlePanel
      Me.KryptonLabel2.Location = New System.Drawing.Point(3, 3)
      Me.KryptonLabel2.Name = "KryptonLabel2"
      Me.KryptonLabel2.Size = New System.Drawing.Size(311, 24)
      Me.KryptonLabel2.TabIndex = 0
      Me.KryptonLabel2.Values.Text = "Sélection des éléments de recherche"
      '
      'KryptonLabel3
      '
      Me.KryptonLabel3.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitlePanel
      Me.KryptonLabel3.Location = New System.Drawing.Point(3, 3)
      Me.KryptonLabel3.Name = "KryptonLabel3"
      Me.KryptonLabel3.Size = New System.Drawing.Size(316, 24)
      Me.KryptonLabel3.TabIndex = 0
      Me.KryptonLabel3.Values.Text = "Paramètres de sélection des cheptels"
      '
      'KryptonGroup2
      '
      Me.KryptonGroup2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.KryptonGroup2.Location = New System.Drawing.Point(3, 192)
      Me.KryptonGroup2.Name = "KryptonGroup2"
      '
      'KryptonGroup2.Panel
      '
      Me.KryptonGroup2.Panel.Controls.Add(Me.btnEffacerMvt)
      Me.KryptonGroup2.Panel.Controls.Add(Me.dGridMvt)
      Me.KryptonGroup2.Panel.Controls.Add(Me.KryptonLabel5)
      Me.KryptonGroup2.Size = New System.Drawing.Size(884, 402)
      Me.KryptonGroup2.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
      Me.KryptonGroup2.StateCommon.Border.Rounding = 7
      Me.KryptonGroup2.TabIndex = 2
      '
      'btnEffacerMvt
      '
      Me.btnEffacerMvt.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.btnEffacerMvt.Location = New System.Drawing.Point(720, 3)
      Me.btnEffacerMvt.Name = "btnEffacerMvt"
      Me.btnEffacerMvt.Size = New System.Drawing.Size(152, 25)
      Me.btnEffacerMvt.TabIndex = 2
      Me.btnEffacerMvt.Values.Image = CType(resources.GetObject("btnEffacerMvt.Values.Image"), System.Drawing.Image)
      Me.btnEffacerMvt.Values.Text = "Effacer la liste"
      '
      'dGridMvt
      '
      Me.dGridMvt.AllowUserToAddRows = False
      Me.dGridMvt.AllowUserToDeleteRows = False
      Me.dGridMvt.AllowUserToResizeRows = False
      DataGridViewCellStyle1.BackColor = System.Drawing.Color.White
      DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(198, Byte), Integer))
      DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.White
      Me.dGridMvt.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
      Me.dGridMvt.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.dGridMvt.AutoGenerateColumns = False
      Me.dGridMvt.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
      Me.dGridMvt.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.NumeroCheptel, Me.NumeroBovin, Me.DateEntree, Me.CauseEntree, Me.DateNotificationEntree, Me.DelaiEntree, Me.DateSortie, Me.CauseSortie, Me.DateNotificationSortie, Me.DelaiSortie})
      Me.dGridMvt.DataSource = Me.dBindMvts
      Me.dGridMvt.DisableContextMenu = False
      Me.dGridMvt.DisableTopLeftMenu = False
      Me.dGridMvt.Location = New System.Drawing.Point(6, 33)
      Me.dGridMvt.Name = "dGridMvt"
      Me.dGridMvt.ReadOnly = True
      Me.dGridMvt.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
      Me.dGridMvt.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
      Me.dGridMvt.Size = New System.Drawing.Size(866, 360)
      Me.dGridMvt.TabIndex = 1
      '
      'NumeroCheptel
      '
      Me.NumeroCheptel.DataPropertyName = "NumeroCheptel"
      Me.NumeroCheptel.HeaderText = "Cheptel"
      Me.NumeroCheptel.Name = "NumeroCheptel"
      Me.NumeroCheptel.ReadOnly = True
      Me.NumeroCheptel.Width = 72
      '
      'NumeroBovin
      '
      Me.NumeroBovin.DataPropertyName = "NumeroBovin"
      Me.NumeroBovin.HeaderText = "Bovin"
      Me.NumeroBovin.Name = "NumeroBovin"
      Me.NumeroBovin.ReadOnly = True
      Me.NumeroBovin.Width = 63
      '
      'DateEntree
      '
      Me.DateEntree.DataPropertyName = "DateEntree"
      Me.DateEntree.HeaderText = "Dt. Entrée"
      Me.DateEntree.Name = "DateEntree"
      Me.DateEntree.ReadOnly = True
      Me.DateEntree.Width = 84
      '
      'CauseEntree
      '
      Me.CauseEntree.DataPropertyName = "CodeCauseEntree"
      Me.CauseEntree.HeaderText = "C. Ent."
      Me.CauseEntree.Name = "CauseEntree"
      Me.CauseEntree.ReadOnly = True
      Me.CauseEntree.Width = 68
      '
      'DateNotificationEntree
      '
      Me.DateNotificationEntree.DataPropertyName = "DateNotificationEntree"
      Me.DateNotificationEntree.HeaderText = "Dt. Notif. Entr."
      Me.DateNotificationEntree.Name = "DateNotificationEntree"
      Me.DateNotificationEntree.ReadOnly = True
      Me.DateNotificationEntree.Width = 103
      '
      'DelaiEntree
      '
      Me.DelaiEntree.DataPropertyName = "DelaiEntree"
      Me.DelaiEntree.HeaderText = "Délai Entr."
      Me.DelaiEntree.Name = "DelaiEntree"
      Me.DelaiEntree.ReadOnly = True
      Me.DelaiEntree.Width = 85
      '
      'DateSortie
      '
      Me.DateSortie.DataPropertyName = "DateSortie"
      Me.DateSortie.HeaderText = "Dt. Sortie"
      Me.DateSortie.Name = "DateSortie"
      Me.DateSortie.ReadOnly = True
      Me.DateSortie.Width = 80
      '
      'CauseSortie
      '
      Me.CauseSortie.DataPropertyName = "CodeCauseSortie"
      Me.CauseSortie.HeaderText = "C. Sort."
      Me.CauseSortie.Name = "CauseSortie"
      Me.CauseSortie.ReadOnly = True
      Me.CauseSortie.Width = 71
      '
      'DateNotificationSortie
      '
      Me.DateNotificationSortie.DataPropertyName = "DateNotificationSortie"
      Me.DateNotificationSortie.HeaderText = "Dt. Notif. Sort."
      Me.DateNotificationSortie.Name = "DateNotificationSortie"
      Me.DateNotificationSortie.ReadOnly = True
      Me.DateNotificationSortie.Width = 103
      '
      'DelaiSortie
      '
      Me.DelaiSortie.DataPropertyName = "DelaiSortie"
      Me.DelaiSortie.HeaderText = "Délai Sort."
      Me.DelaiSortie.Name = "DelaiSortie"
      Me.DelaiSortie.ReadOnly = True
      Me.DelaiSortie.Width = 85
      '
      'dBindMvts
      '
      Me.dBindMvts.AllowNew = False
      Me.dBindMvts.DataSource = GetType(Lordaren.Elevage.Objets.Belterex.Mvt)
      '
      'KryptonLabel5
      '
      Me.KryptonLabel5.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitlePanel
      Me.KryptonLabel5.Location = New System.Drawing.Point(3, 3)
      Me.KryptonLabel5.Name = "KryptonLabel5"
      Me.KryptonLabel5.Size = New System.Drawing.Size(277, 24)
      Me.KryptonLabel5.TabIndex = 0
      Me.KryptonLabel5.Values.Text = "Liste des mouvements hors délai"
      '
      'VisuStatsHorsDelai
      '
      Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
      Me.BanniereImage = CType(resources.GetObject("$this.BanniereImage"), System.Drawing.Image)
      Me.BanniereTexte = "Cet écran permet de visualiser les mouvements hors délai qui apparraissent au nivea" & _
          "u du suivi qualité"
      Me.BanniereTitre = "Visualisation des mouvements hors délai"
      Me.ClientSize = New System.Drawing.Size(890, 619)
      Me.Controls.Add(Me.KryptonGroup2)
      Me.Controls.Add(Me.KryptonGroup1)
      Me.Cursor = System.Windows.Forms.Cursors.Default
      Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
      Me.Name = "VisuStatsHorsDelai"
      Me.ShowBanniere = True
      Me.ShowStatusStrip = True
      Me.Text = "Visualisation des mouvements hors délai"
      Me.Controls.SetChildIndex(Me.KryptonGroup1, 0)
      Me.Controls.SetChildIndex(Me.KryptonGroup2, 0)
      CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).EndInit()
      Me.KryptonGroup1.Panel.ResumeLayout(False)
      Me.KryptonGroup1.Panel.PerformLayout()
      CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).EndInit()
      Me.KryptonGroup1.ResumeLayout(False)
      CType(Me.ucCheptel, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.cmbTypeMvtSorties, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.txtNumDelai, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.cmbTypeMvtEntrees, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.cmbPeriode, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).EndInit()
      Me.KryptonGroup2.Panel.ResumeLayout(False)
      Me.KryptonGroup2.Panel.PerformLayout()
      CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).EndInit()
      Me.KryptonGroup2.ResumeLayout(False)
      CType(Me.dGridMvt, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.dBindMvts, System.ComponentModel.ISupportInitialize).EndInit()
      Me.ResumeLayout(False)
      Me.PerformLayout()

    End Sub
    Private WithEvents Btn_Fermer As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents KryptonGroup1 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents KryptonLabel2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonLabel3 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonGroup2 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents KryptonLabel5 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents dGridMvt As GallaTor.Winforms.Krypton.Controls.DataGridView
    Private WithEvents btnEffacerMvt As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Private WithEvents cmbPeriode As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
    Private WithEvents cmbTypeMvtEntrees As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
    Private WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents dBindMvts As System.Windows.Forms.BindingSource
    Private WithEvents ckSorties As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
    Private WithEvents ckEntrees As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
    Private WithEvents cmbTypeMvtSorties As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
    Private WithEvents txtNumDelai As GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox
    Private WithEvents ucCheptel As Lordaren.Winforms.Krypton.Controls.TiersSelector
    Private WithEvents lblCheptel As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents Btn_Rechercher As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents NumeroCheptel As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents NumeroBovin As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents DateEntree As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents CauseEntree As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents DateNotificationEntree As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents DelaiEntree As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents DateSortie As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents CauseSortie As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents DateNotificationSortie As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents DelaiSortie As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
End Namespace
