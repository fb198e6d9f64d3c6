Imports Lordaren.Winforms.Krypton.Forms
Imports Lordaren.Winforms.Krypton.Controls
Imports GallaTor.Winforms.Krypton.Forms
Imports GallaTor.Winforms.Krypton.Controls

Namespace Elevage.Winforms.Krypton.Forms.Ipg
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public NotInheritable Class VerifCheptelsBellemex
    Inherits BaseForm

    'La méthode substituée Dispose du formulaire pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New ComponentModel.Container
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(VerifCheptelsBellemex))
        Dim DataGridViewCellStyle1 As DataGridViewCellStyle = New DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As DataGridViewCellStyle = New DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As DataGridViewCellStyle = New DataGridViewCellStyle
        Dim DataGridViewCellStyle4 As DataGridViewCellStyle = New DataGridViewCellStyle
        Dim DataGridViewCellStyle5 As DataGridViewCellStyle = New DataGridViewCellStyle
        Dim DataGridViewCellStyle6 As DataGridViewCellStyle = New DataGridViewCellStyle
        Dim DataGridViewCellStyle7 As DataGridViewCellStyle = New DataGridViewCellStyle
        Dim DataGridViewCellStyle8 As DataGridViewCellStyle = New DataGridViewCellStyle
        Dim DataGridViewCellStyle9 As DataGridViewCellStyle = New DataGridViewCellStyle
        Dim DataGridViewCellStyle10 As DataGridViewCellStyle = New DataGridViewCellStyle
        Dim DataGridViewCellStyle11 As DataGridViewCellStyle = New DataGridViewCellStyle
        Dim DataGridViewCellStyle12 As DataGridViewCellStyle = New DataGridViewCellStyle
        Me.Btn_Fermer = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.dial_Folder = New FolderBrowserDialog
        Me.KryptonGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonGroup
        Me.ckOnlyWithoutStatut = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox
        Me.cmbEspece = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox
        Me.Btn_Rechercher = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.KryptonLabel2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.KryptonLabel3 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.KryptonGroup2 = New ComponentFactory.Krypton.Toolkit.KryptonGroup
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.dGridCheptels = New GallaTor.Winforms.Krypton.Controls.DataGridView
        Me.colIconeStatut = New GallaTor.Winforms.Krypton.Controls.DataGridViewIconColumn
        Me.colCheptelFormatted = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colCodeEntrepriseBellemex = New System.Windows.Forms.DataGridViewLinkColumn
        Me.colNomEleveur = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colCommuneEleveur = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colEstBovins = New GallaTor.Winforms.Krypton.Controls.DataGridViewIconColumn
        Me.colEstOvins = New GallaTor.Winforms.Krypton.Controls.DataGridViewIconColumn
        Me.colEstCaprins = New GallaTor.Winforms.Krypton.Controls.DataGridViewIconColumn
        Me.colEstPorcins = New GallaTor.Winforms.Krypton.Controls.DataGridViewIconColumn
        Me.colEstVolailles = New GallaTor.Winforms.Krypton.Controls.DataGridViewIconColumn
        Me.colCategorie = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colCodeAnomalieString = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colLibelleAnomalie = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dBindCheptels = New BindingSource(Me.components)
        Me.hdrGrDetail = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
        Me.btnSpecDetailCheptel = New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup
        Me.LabeledTextBox7 = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox
        Me.btnGotoBellemex = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.picVolailles = New System.Windows.Forms.PictureBox
        Me.picPorcins = New System.Windows.Forms.PictureBox
        Me.picOvins = New System.Windows.Forms.PictureBox
        Me.picCaprins = New System.Windows.Forms.PictureBox
        Me.picBovins = New System.Windows.Forms.PictureBox
        Me.LabeledTextBox6 = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox
        Me.LabeledTextBox3 = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox
        Me.LabeledTextBox5 = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox
        Me.LabeledTextBox1 = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox
        Me.LabeledTextBox4 = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox
        Me.LabeledTextBox2 = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox
        Me.panBoutonsStatut = New System.Windows.Forms.Panel
        Me.btnMarkIgnorer = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.btnMarkVoirInterne = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.btnOterStatut = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.KryptonLabel4 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.btnMarkTraite = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.btnMarkContacter = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.btnMarkDossierEnvoye = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.btnMarkExpertise = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.KryptonLabel5 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.ctlDepartement = New Lordaren.Winforms.Krypton.Controls.DepartementSelector
        Dim KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonGroup1.Panel.SuspendLayout()
        Me.KryptonGroup1.SuspendLayout()
        CType(Me.cmbEspece, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonGroup2.Panel.SuspendLayout()
        Me.KryptonGroup2.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.dGridCheptels, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dBindCheptels, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.hdrGrDetail, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.hdrGrDetail.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.hdrGrDetail.Panel.SuspendLayout()
        Me.hdrGrDetail.SuspendLayout()
        CType(Me.LabeledTextBox7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picVolailles, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picPorcins, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picOvins, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picCaprins, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picBovins, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LabeledTextBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LabeledTextBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LabeledTextBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LabeledTextBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LabeledTextBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LabeledTextBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panBoutonsStatut.SuspendLayout()
        CType(Me.ctlDepartement, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'KryptonLabel1
        '
        KryptonLabel1.Location = New System.Drawing.Point(9, 31)
        KryptonLabel1.Name = "KryptonLabel1"
        KryptonLabel1.Size = New System.Drawing.Size(96, 16)
        KryptonLabel1.TabIndex = 6
        KryptonLabel1.Values.Text = "Type d'extraction"
        '
        'Btn_Fermer
        '
        Me.Btn_Fermer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Fermer.Location = New System.Drawing.Point(897, 26)
        Me.Btn_Fermer.Name = "Btn_Fermer"
        Me.Btn_Fermer.Size = New System.Drawing.Size(92, 25)
        Me.Btn_Fermer.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.Btn_Fermer.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.Btn_Fermer.TabIndex = 5
        Me.Btn_Fermer.Values.Image = CType(resources.GetObject("Btn_Fermer.Values.Image"), System.Drawing.Image)
        Me.Btn_Fermer.Values.Text = "Fermer"
        '
        'KryptonGroup1
        '
        Me.KryptonGroup1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.KryptonGroup1.Location = New System.Drawing.Point(3, 6)
        Me.KryptonGroup1.Name = "KryptonGroup1"
        '
        'KryptonGroup1.Panel
        '
        Me.KryptonGroup1.Panel.Controls.Add(Me.ckOnlyWithoutStatut)
        Me.KryptonGroup1.Panel.Controls.Add(Me.cmbEspece)
        Me.KryptonGroup1.Panel.Controls.Add(Me.Btn_Rechercher)
        Me.KryptonGroup1.Panel.Controls.Add(Me.ctlDepartement)
        Me.KryptonGroup1.Panel.Controls.Add(Me.KryptonLabel2)
        Me.KryptonGroup1.Panel.Controls.Add(Me.Btn_Fermer)
        Me.KryptonGroup1.Size = New System.Drawing.Size(1001, 99)
        Me.KryptonGroup1.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.KryptonGroup1.StateCommon.Border.Rounding = 7
        Me.KryptonGroup1.TabIndex = 0
        '
        'ckOnlyWithoutStatut
        '
        Me.ckOnlyWithoutStatut.Location = New System.Drawing.Point(18, 60)
        Me.ckOnlyWithoutStatut.Name = "ckOnlyWithoutStatut"
        Me.ckOnlyWithoutStatut.Size = New System.Drawing.Size(213, 16)
        Me.ckOnlyWithoutStatut.TabIndex = 3
        Me.ckOnlyWithoutStatut.Values.Text = "N'afficher que les cheptels sans statut"
        '
        'cmbEspece
        '
        Me.cmbEspece.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbEspece.BackColor = System.Drawing.Color.White
        Me.cmbEspece.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.ThemeKrypton
        Me.cmbEspece.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbEspece.Location = New System.Drawing.Point(9, 33)
        Me.cmbEspece.Name = "cmbEspece"
        Me.cmbEspece.Size = New System.Drawing.Size(473, 18)
        Me.cmbEspece.TabIndex = 1
        Me.cmbEspece.Titre = "Espèce"
        '
        'Btn_Rechercher
        '
        Me.Btn_Rechercher.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Rechercher.Location = New System.Drawing.Point(897, 60)
        Me.Btn_Rechercher.Name = "Btn_Rechercher"
        Me.Btn_Rechercher.Size = New System.Drawing.Size(92, 25)
        Me.Btn_Rechercher.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.Btn_Rechercher.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.Btn_Rechercher.TabIndex = 4
        Me.Btn_Rechercher.Values.Image = CType(resources.GetObject("Btn_Rechercher.Values.Image"), System.Drawing.Image)
        Me.Btn_Rechercher.Values.Text = "Rechercher"
        '
        'KryptonLabel2
        '
        Me.KryptonLabel2.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitlePanel
        Me.KryptonLabel2.Location = New System.Drawing.Point(3, 3)
        Me.KryptonLabel2.Name = "KryptonLabel2"
        Me.KryptonLabel2.Size = New System.Drawing.Size(269, 24)
        Me.KryptonLabel2.TabIndex = 0
        Me.KryptonLabel2.Values.Text = "Sélection des cheptels à vérifier"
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
        Me.KryptonGroup2.Location = New System.Drawing.Point(3, 111)
        Me.KryptonGroup2.Name = "KryptonGroup2"
        '
        'KryptonGroup2.Panel
        '
        Me.KryptonGroup2.Panel.Controls.Add(Me.Panel2)
        Me.KryptonGroup2.Panel.Controls.Add(Me.KryptonLabel5)
        Me.KryptonGroup2.Size = New System.Drawing.Size(1001, 484)
        Me.KryptonGroup2.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.KryptonGroup2.StateCommon.Border.Rounding = 7
        Me.KryptonGroup2.TabIndex = 0
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.BackColor = System.Drawing.Color.Transparent
        Me.Panel2.Controls.Add(Me.dGridCheptels)
        Me.Panel2.Controls.Add(Me.hdrGrDetail)
        Me.Panel2.Controls.Add(Me.panBoutonsStatut)
        Me.Panel2.Location = New System.Drawing.Point(9, 24)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(981, 451)
        Me.Panel2.TabIndex = 12
        '
        'dGridCheptels
        '
        Me.dGridCheptels.AllowUserToAddRows = False
        Me.dGridCheptels.AllowUserToDeleteRows = False
        Me.dGridCheptels.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(198, Byte), Integer))
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.White
        Me.dGridCheptels.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dGridCheptels.AutoGenerateColumns = False
        Me.dGridCheptels.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.dGridCheptels.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colIconeStatut, Me.colCheptelFormatted, Me.colCodeEntrepriseBellemex, Me.colNomEleveur, Me.colCommuneEleveur, Me.colEstBovins, Me.colEstOvins, Me.colEstCaprins, Me.colEstPorcins, Me.colEstVolailles, Me.colCategorie, Me.colCodeAnomalieString, Me.colLibelleAnomalie})
        Me.dGridCheptels.DataSource = Me.dBindCheptels
        Me.dGridCheptels.DisableContextMenu = False
        Me.dGridCheptels.DisableTopLeftMenu = False
        Me.dGridCheptels.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dGridCheptels.Location = New System.Drawing.Point(0, 0)
        Me.dGridCheptels.MultiSelect = False
        Me.dGridCheptels.Name = "dGridCheptels"
        Me.dGridCheptels.RowHeadersWidth = 20
        Me.dGridCheptels.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dGridCheptels.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dGridCheptels.Size = New System.Drawing.Size(981, 315)
        Me.dGridCheptels.TabIndex = 0
        '
        'colIconeStatut
        '
        Me.colIconeStatut.DataPropertyName = "IconeStatut"
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.NullValue = CType(resources.GetObject("DataGridViewCellStyle2.NullValue"), Object)
        Me.colIconeStatut.DefaultCellStyle = DataGridViewCellStyle2
        Me.colIconeStatut.HeaderText = "Statut"
        Me.colIconeStatut.Name = "colIconeStatut"
        Me.colIconeStatut.ReadOnly = True
        Me.colIconeStatut.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colIconeStatut.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.colIconeStatut.Width = 64
        '
        'colCheptelFormatted
        '
        Me.colCheptelFormatted.DataPropertyName = "CheptelFormatted"
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.colCheptelFormatted.DefaultCellStyle = DataGridViewCellStyle3
        Me.colCheptelFormatted.HeaderText = "N° Chept."
        Me.colCheptelFormatted.Name = "colCheptelFormatted"
        Me.colCheptelFormatted.ReadOnly = True
        Me.colCheptelFormatted.Width = 82
        '
        'colCodeEntrepriseBellemex
        '
        Me.colCodeEntrepriseBellemex.DataPropertyName = "CodeEntrepriseBellemex"
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.colCodeEntrepriseBellemex.DefaultCellStyle = DataGridViewCellStyle4
        Me.colCodeEntrepriseBellemex.HeaderText = "Code Bellemex"
        Me.colCodeEntrepriseBellemex.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.colCodeEntrepriseBellemex.LinkColor = System.Drawing.Color.Red
        Me.colCodeEntrepriseBellemex.Name = "colCodeEntrepriseBellemex"
        Me.colCodeEntrepriseBellemex.ReadOnly = True
        Me.colCodeEntrepriseBellemex.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colCodeEntrepriseBellemex.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.colCodeEntrepriseBellemex.Width = 98
        '
        'colNomEleveur
        '
        Me.colNomEleveur.DataPropertyName = "NomEleveur"
        Me.colNomEleveur.HeaderText = "Nom"
        Me.colNomEleveur.Name = "colNomEleveur"
        Me.colNomEleveur.ReadOnly = True
        Me.colNomEleveur.Width = 58
        '
        'colCommuneEleveur
        '
        Me.colCommuneEleveur.DataPropertyName = "CommuneEleveur"
        Me.colCommuneEleveur.HeaderText = "Commune"
        Me.colCommuneEleveur.Name = "colCommuneEleveur"
        Me.colCommuneEleveur.ReadOnly = True
        Me.colCommuneEleveur.Width = 83
        '
        'colEstBovins
        '
        Me.colEstBovins.DataPropertyName = "IconeEstBovins"
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle5.NullValue = CType(resources.GetObject("DataGridViewCellStyle5.NullValue"), Object)
        Me.colEstBovins.DefaultCellStyle = DataGridViewCellStyle5
        Me.colEstBovins.HeaderText = "B"
        Me.colEstBovins.Name = "colEstBovins"
        Me.colEstBovins.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.colEstBovins.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.colEstBovins.ToolTipText = "Indique si le cheptel est actif en bovins"
        Me.colEstBovins.Width = 43
        '
        'colEstOvins
        '
        Me.colEstOvins.DataPropertyName = "IconeEstOvins"
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle6.NullValue = CType(resources.GetObject("DataGridViewCellStyle6.NullValue"), Object)
        Me.colEstOvins.DefaultCellStyle = DataGridViewCellStyle6
        Me.colEstOvins.HeaderText = "O"
        Me.colEstOvins.Name = "colEstOvins"
        Me.colEstOvins.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.colEstOvins.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.colEstOvins.ToolTipText = "Indique si le cheptel est actif en ovins"
        Me.colEstOvins.Width = 44
        '
        'colEstCaprins
        '
        Me.colEstCaprins.DataPropertyName = "IconeEstCaprins"
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle7.NullValue = CType(resources.GetObject("DataGridViewCellStyle7.NullValue"), Object)
        Me.colEstCaprins.DefaultCellStyle = DataGridViewCellStyle7
        Me.colEstCaprins.HeaderText = "C"
        Me.colEstCaprins.Name = "colEstCaprins"
        Me.colEstCaprins.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.colEstCaprins.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.colEstCaprins.ToolTipText = "Indique si le cheptel est actif en caprins"
        Me.colEstCaprins.Width = 43
        '
        'colEstPorcins
        '
        Me.colEstPorcins.DataPropertyName = "IconeEstPorcins"
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle8.NullValue = CType(resources.GetObject("DataGridViewCellStyle8.NullValue"), Object)
        Me.colEstPorcins.DefaultCellStyle = DataGridViewCellStyle8
        Me.colEstPorcins.HeaderText = "P"
        Me.colEstPorcins.Name = "colEstPorcins"
        Me.colEstPorcins.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.colEstPorcins.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.colEstPorcins.ToolTipText = "Indique si le cheptel est actif en porcins"
        Me.colEstPorcins.Width = 43
        '
        'colEstVolailles
        '
        Me.colEstVolailles.DataPropertyName = "IconeEstVolailles"
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle9.NullValue = CType(resources.GetObject("DataGridViewCellStyle9.NullValue"), Object)
        Me.colEstVolailles.DefaultCellStyle = DataGridViewCellStyle9
        Me.colEstVolailles.HeaderText = "V"
        Me.colEstVolailles.Name = "colEstVolailles"
        Me.colEstVolailles.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.colEstVolailles.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.colEstVolailles.ToolTipText = "Indique si le cheptel est actif en volailles"
        Me.colEstVolailles.Width = 43
        '
        'colCategorie
        '
        Me.colCategorie.DataPropertyName = "Categorie"
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.colCategorie.DefaultCellStyle = DataGridViewCellStyle10
        Me.colCategorie.HeaderText = "Cat."
        Me.colCategorie.Name = "colCategorie"
        Me.colCategorie.ReadOnly = True
        Me.colCategorie.Width = 55
        '
        'colCodeAnomalieString
        '
        Me.colCodeAnomalieString.DataPropertyName = "CodeAnomalieString"
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.colCodeAnomalieString.DefaultCellStyle = DataGridViewCellStyle11
        Me.colCodeAnomalieString.HeaderText = "Code"
        Me.colCodeAnomalieString.Name = "colCodeAnomalieString"
        Me.colCodeAnomalieString.ReadOnly = True
        Me.colCodeAnomalieString.Width = 61
        '
        'colLibelleAnomalie
        '
        Me.colLibelleAnomalie.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colLibelleAnomalie.DataPropertyName = "LibelleAnomalie"
        DataGridViewCellStyle12.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colLibelleAnomalie.DefaultCellStyle = DataGridViewCellStyle12
        Me.colLibelleAnomalie.HeaderText = "Anomalie"
        Me.colLibelleAnomalie.Name = "colLibelleAnomalie"
        Me.colLibelleAnomalie.ReadOnly = True
        '
        'dBindCheptels
        '
        Me.dBindCheptels.AllowNew = False
        Me.dBindCheptels.DataSource = GetType(Lordaren.Elevage.Objets.Statistiques.CheptelAnoBellemex)
        '
        'hdrGrDetail
        '
        Me.hdrGrDetail.AutoSize = True
        Me.hdrGrDetail.ButtonSpecs.AddRange(New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup() {Me.btnSpecDetailCheptel})
        Me.hdrGrDetail.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.hdrGrDetail.HeaderVisibleSecondary = False
        Me.hdrGrDetail.Location = New System.Drawing.Point(0, 315)
        Me.hdrGrDetail.Name = "hdrGrDetail"
        '
        'hdrGrDetail.Panel
        '
        Me.hdrGrDetail.Panel.Controls.Add(Me.LabeledTextBox7)
        Me.hdrGrDetail.Panel.Controls.Add(Me.btnGotoBellemex)
        Me.hdrGrDetail.Panel.Controls.Add(Me.picVolailles)
        Me.hdrGrDetail.Panel.Controls.Add(Me.picPorcins)
        Me.hdrGrDetail.Panel.Controls.Add(Me.picOvins)
        Me.hdrGrDetail.Panel.Controls.Add(Me.picCaprins)
        Me.hdrGrDetail.Panel.Controls.Add(Me.picBovins)
        Me.hdrGrDetail.Panel.Controls.Add(Me.LabeledTextBox6)
        Me.hdrGrDetail.Panel.Controls.Add(Me.LabeledTextBox3)
        Me.hdrGrDetail.Panel.Controls.Add(Me.LabeledTextBox5)
        Me.hdrGrDetail.Panel.Controls.Add(Me.LabeledTextBox1)
        Me.hdrGrDetail.Panel.Controls.Add(Me.LabeledTextBox4)
        Me.hdrGrDetail.Panel.Controls.Add(Me.LabeledTextBox2)
        Me.hdrGrDetail.Size = New System.Drawing.Size(981, 104)
        Me.hdrGrDetail.TabIndex = 1
        Me.hdrGrDetail.ValuesPrimary.Heading = "Détails relatifs au cheptel en anomalie sélectionné"
        Me.hdrGrDetail.ValuesPrimary.Image = CType(resources.GetObject("hdrGrDetail.ValuesPrimary.Image"), System.Drawing.Image)
        '
        'btnSpecDetailCheptel
        '
        Me.btnSpecDetailCheptel.Type = ComponentFactory.Krypton.Toolkit.PaletteButtonSpecStyle.ArrowDown
        Me.btnSpecDetailCheptel.UniqueName = "C5D9A015310A4DD3C99E394A6B45CDF2"
        '
        'LabeledTextBox7
        '
        Me.LabeledTextBox7.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabeledTextBox7.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.ThemeKrypton
        Me.LabeledTextBox7.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindCheptels, "DateAnomalie", True))
        Me.LabeledTextBox7.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.LabeledTextBox7.LabelText = "Date de détection de l'anomalie"
        Me.LabeledTextBox7.Location = New System.Drawing.Point(470, 3)
        Me.LabeledTextBox7.MaxLength = 32767
        Me.LabeledTextBox7.Name = "LabeledTextBox7"
        Me.LabeledTextBox7.ReadOnly = True
        Me.LabeledTextBox7.Size = New System.Drawing.Size(506, 19)
        Me.LabeledTextBox7.TabIndex = 21
        Me.LabeledTextBox7.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.LabeledTextBox7.TextBackColor = System.Drawing.Color.Empty
        '
        'btnGotoBellemex
        '
        Me.btnGotoBellemex.Location = New System.Drawing.Point(327, 49)
        Me.btnGotoBellemex.Name = "btnGotoBellemex"
        Me.btnGotoBellemex.Size = New System.Drawing.Size(176, 25)
        Me.btnGotoBellemex.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.btnGotoBellemex.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.btnGotoBellemex.TabIndex = 6
        Me.btnGotoBellemex.Values.Image = CType(resources.GetObject("btnGotoBellemex.Values.Image"), System.Drawing.Image)
        Me.btnGotoBellemex.Values.Text = "Accéder à la fiche BELLEMEX"
        '
        'picVolailles
        '
        Me.picVolailles.BackColor = System.Drawing.Color.Transparent
        Me.picVolailles.Image = CType(resources.GetObject("picVolailles.Image"), System.Drawing.Image)
        Me.picVolailles.Location = New System.Drawing.Point(440, 27)
        Me.picVolailles.Name = "picVolailles"
        Me.picVolailles.Size = New System.Drawing.Size(16, 16)
        Me.picVolailles.TabIndex = 20
        Me.picVolailles.TabStop = False
        '
        'picPorcins
        '
        Me.picPorcins.BackColor = System.Drawing.Color.Transparent
        Me.picPorcins.Image = CType(resources.GetObject("picPorcins.Image"), System.Drawing.Image)
        Me.picPorcins.Location = New System.Drawing.Point(416, 27)
        Me.picPorcins.Name = "picPorcins"
        Me.picPorcins.Size = New System.Drawing.Size(16, 16)
        Me.picPorcins.TabIndex = 19
        Me.picPorcins.TabStop = False
        '
        'picOvins
        '
        Me.picOvins.BackColor = System.Drawing.Color.Transparent
        Me.picOvins.Image = CType(resources.GetObject("picOvins.Image"), System.Drawing.Image)
        Me.picOvins.Location = New System.Drawing.Point(368, 27)
        Me.picOvins.Name = "picOvins"
        Me.picOvins.Size = New System.Drawing.Size(16, 16)
        Me.picOvins.TabIndex = 18
        Me.picOvins.TabStop = False
        '
        'picCaprins
        '
        Me.picCaprins.BackColor = System.Drawing.Color.Transparent
        Me.picCaprins.Image = CType(resources.GetObject("picCaprins.Image"), System.Drawing.Image)
        Me.picCaprins.Location = New System.Drawing.Point(392, 27)
        Me.picCaprins.Name = "picCaprins"
        Me.picCaprins.Size = New System.Drawing.Size(16, 16)
        Me.picCaprins.TabIndex = 17
        Me.picCaprins.TabStop = False
        '
        'picBovins
        '
        Me.picBovins.BackColor = System.Drawing.Color.Transparent
        Me.picBovins.Image = CType(resources.GetObject("picBovins.Image"), System.Drawing.Image)
        Me.picBovins.Location = New System.Drawing.Point(344, 27)
        Me.picBovins.Name = "picBovins"
        Me.picBovins.Size = New System.Drawing.Size(16, 16)
        Me.picBovins.TabIndex = 16
        Me.picBovins.TabStop = False
        '
        'LabeledTextBox6
        '
        Me.LabeledTextBox6.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.ThemeKrypton
        Me.LabeledTextBox6.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindCheptels, "CommuneEleveur", True))
        Me.LabeledTextBox6.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.LabeledTextBox6.LabelText = "Commune"
        Me.LabeledTextBox6.Location = New System.Drawing.Point(1, 53)
        Me.LabeledTextBox6.MaxLength = 32767
        Me.LabeledTextBox6.Name = "LabeledTextBox6"
        Me.LabeledTextBox6.ReadOnly = True
        Me.LabeledTextBox6.Size = New System.Drawing.Size(320, 19)
        Me.LabeledTextBox6.TabIndex = 5
        Me.LabeledTextBox6.TextBackColor = System.Drawing.Color.Empty
        '
        'LabeledTextBox3
        '
        Me.LabeledTextBox3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabeledTextBox3.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.ThemeKrypton
        Me.LabeledTextBox3.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindCheptels, "LibelleAnomalie", True))
        Me.LabeledTextBox3.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.LabeledTextBox3.LabelText = "Détail"
        Me.LabeledTextBox3.Location = New System.Drawing.Point(470, 27)
        Me.LabeledTextBox3.MaxLength = 32767
        Me.LabeledTextBox3.Multiline = True
        Me.LabeledTextBox3.Name = "LabeledTextBox3"
        Me.LabeledTextBox3.ReadOnly = True
        Me.LabeledTextBox3.Size = New System.Drawing.Size(506, 48)
        Me.LabeledTextBox3.TabIndex = 3
        Me.LabeledTextBox3.TextBackColor = System.Drawing.Color.Empty
        '
        'LabeledTextBox5
        '
        Me.LabeledTextBox5.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.ThemeKrypton
        Me.LabeledTextBox5.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindCheptels, "NomEleveur", True))
        Me.LabeledTextBox5.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.LabeledTextBox5.LabelText = "Nom"
        Me.LabeledTextBox5.Location = New System.Drawing.Point(1, 28)
        Me.LabeledTextBox5.MaxLength = 32767
        Me.LabeledTextBox5.Name = "LabeledTextBox5"
        Me.LabeledTextBox5.ReadOnly = True
        Me.LabeledTextBox5.Size = New System.Drawing.Size(320, 19)
        Me.LabeledTextBox5.TabIndex = 4
        Me.LabeledTextBox5.TextBackColor = System.Drawing.Color.Empty
        '
        'LabeledTextBox1
        '
        Me.LabeledTextBox1.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.ThemeKrypton
        Me.LabeledTextBox1.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindCheptels, "CheptelFormatted", True))
        Me.LabeledTextBox1.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.LabeledTextBox1.LabelText = "Cheptel"
        Me.LabeledTextBox1.Location = New System.Drawing.Point(1, 3)
        Me.LabeledTextBox1.MaxLength = 32767
        Me.LabeledTextBox1.Name = "LabeledTextBox1"
        Me.LabeledTextBox1.ReadOnly = True
        Me.LabeledTextBox1.Size = New System.Drawing.Size(144, 19)
        Me.LabeledTextBox1.TabIndex = 0
        Me.LabeledTextBox1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.LabeledTextBox1.TextBackColor = System.Drawing.Color.Empty
        '
        'LabeledTextBox4
        '
        Me.LabeledTextBox4.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.ThemeKrypton
        Me.LabeledTextBox4.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindCheptels, "CodeEntrepriseBellemex", True))
        Me.LabeledTextBox4.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.LabeledTextBox4.LabelText = "Code BELLEMEX"
        Me.LabeledTextBox4.Location = New System.Drawing.Point(151, 3)
        Me.LabeledTextBox4.MaxLength = 32767
        Me.LabeledTextBox4.Name = "LabeledTextBox4"
        Me.LabeledTextBox4.ReadOnly = True
        Me.LabeledTextBox4.Size = New System.Drawing.Size(170, 19)
        Me.LabeledTextBox4.TabIndex = 1
        Me.LabeledTextBox4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.LabeledTextBox4.TextBackColor = System.Drawing.Color.Empty
        '
        'LabeledTextBox2
        '
        Me.LabeledTextBox2.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.ThemeKrypton
        Me.LabeledTextBox2.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindCheptels, "CodeAnomalieString", True))
        Me.LabeledTextBox2.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.LabeledTextBox2.LabelText = "Code anomalie"
        Me.LabeledTextBox2.Location = New System.Drawing.Point(327, 3)
        Me.LabeledTextBox2.MaxLength = 32767
        Me.LabeledTextBox2.Name = "LabeledTextBox2"
        Me.LabeledTextBox2.ReadOnly = True
        Me.LabeledTextBox2.Size = New System.Drawing.Size(137, 19)
        Me.LabeledTextBox2.TabIndex = 2
        Me.LabeledTextBox2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.LabeledTextBox2.TextBackColor = System.Drawing.Color.Empty
        '
        'panBoutonsStatut
        '
        Me.panBoutonsStatut.BackColor = System.Drawing.Color.Transparent
        Me.panBoutonsStatut.Controls.Add(Me.btnMarkIgnorer)
        Me.panBoutonsStatut.Controls.Add(Me.btnMarkVoirInterne)
        Me.panBoutonsStatut.Controls.Add(Me.btnOterStatut)
        Me.panBoutonsStatut.Controls.Add(Me.KryptonLabel4)
        Me.panBoutonsStatut.Controls.Add(Me.btnMarkTraite)
        Me.panBoutonsStatut.Controls.Add(Me.btnMarkContacter)
        Me.panBoutonsStatut.Controls.Add(Me.btnMarkDossierEnvoye)
        Me.panBoutonsStatut.Controls.Add(Me.btnMarkExpertise)
        Me.panBoutonsStatut.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panBoutonsStatut.Location = New System.Drawing.Point(0, 419)
        Me.panBoutonsStatut.Name = "panBoutonsStatut"
        Me.panBoutonsStatut.Size = New System.Drawing.Size(981, 32)
        Me.panBoutonsStatut.TabIndex = 2
        '
        'btnMarkIgnorer
        '
        Me.btnMarkIgnorer.Location = New System.Drawing.Point(903, 4)
        Me.btnMarkIgnorer.Name = "btnMarkIgnorer"
        Me.btnMarkIgnorer.Size = New System.Drawing.Size(73, 25)
        Me.btnMarkIgnorer.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.btnMarkIgnorer.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.btnMarkIgnorer.TabIndex = 9
        Me.btnMarkIgnorer.Values.Image = CType(resources.GetObject("btnMarkIgnore.Values.Image"), System.Drawing.Image)
        Me.btnMarkIgnorer.Values.Text = "Ignorer"
        '
        'btnMarkVoirInterne
        '
        Me.btnMarkVoirInterne.Location = New System.Drawing.Point(718, 4)
        Me.btnMarkVoirInterne.Name = "btnMarkVoirInterne"
        Me.btnMarkVoirInterne.Size = New System.Drawing.Size(179, 25)
        Me.btnMarkVoirInterne.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.btnMarkVoirInterne.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.btnMarkVoirInterne.TabIndex = 8
        Me.btnMarkVoirInterne.Values.Image = CType(resources.GetObject("btnMarkVoirInterne.Values.Image"), System.Drawing.Image)
        Me.btnMarkVoirInterne.Values.Text = "A voir en interne (CA Quarelia)"
        '
        'btnOterStatut
        '
        Me.btnOterStatut.Location = New System.Drawing.Point(3, 4)
        Me.btnOterStatut.Name = "btnOterStatut"
        Me.btnOterStatut.Size = New System.Drawing.Size(92, 25)
        Me.btnOterStatut.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.btnOterStatut.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.btnOterStatut.TabIndex = 2
        Me.btnOterStatut.Values.Image = CType(resources.GetObject("btnOterStatut.Values.Image"), System.Drawing.Image)
        Me.btnOterStatut.Values.Text = "Oter statut"
        '
        'KryptonLabel4
        '
        Me.KryptonLabel4.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldControl
        Me.KryptonLabel4.Location = New System.Drawing.Point(101, 8)
        Me.KryptonLabel4.Name = "KryptonLabel4"
        Me.KryptonLabel4.Size = New System.Drawing.Size(135, 16)
        Me.KryptonLabel4.TabIndex = 3
        Me.KryptonLabel4.Values.Text = "Marquer la ligne active : "
        '
        'btnMarkTraite
        '
        Me.btnMarkTraite.Location = New System.Drawing.Point(244, 4)
        Me.btnMarkTraite.Name = "btnMarkTraite"
        Me.btnMarkTraite.Size = New System.Drawing.Size(65, 25)
        Me.btnMarkTraite.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.btnMarkTraite.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.btnMarkTraite.TabIndex = 4
        Me.btnMarkTraite.Values.Image = CType(resources.GetObject("btnMarkTraite.Values.Image"), System.Drawing.Image)
        Me.btnMarkTraite.Values.Text = "Traité"
        '
        'btnMarkContacter
        '
        Me.btnMarkContacter.Location = New System.Drawing.Point(315, 4)
        Me.btnMarkContacter.Name = "btnMarkContacter"
        Me.btnMarkContacter.Size = New System.Drawing.Size(129, 25)
        Me.btnMarkContacter.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.btnMarkContacter.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.btnMarkContacter.TabIndex = 5
        Me.btnMarkContacter.Values.Image = CType(resources.GetObject("btnMarkContacter.Values.Image"), System.Drawing.Image)
        Me.btnMarkContacter.Values.Text = "Eleveur à contacter"
        '
        'btnMarkDossierEnvoye
        '
        Me.btnMarkDossierEnvoye.Location = New System.Drawing.Point(450, 4)
        Me.btnMarkDossierEnvoye.Name = "btnMarkDossierEnvoye"
        Me.btnMarkDossierEnvoye.Size = New System.Drawing.Size(164, 25)
        Me.btnMarkDossierEnvoye.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.btnMarkDossierEnvoye.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.btnMarkDossierEnvoye.TabIndex = 6
        Me.btnMarkDossierEnvoye.Values.Image = CType(resources.GetObject("btnMarkDossierEnvoye.Values.Image"), System.Drawing.Image)
        Me.btnMarkDossierEnvoye.Values.Text = "Dossier envoyé à l'éleveur"
        '
        'btnMarkExpertise
        '
        Me.btnMarkExpertise.Location = New System.Drawing.Point(620, 4)
        Me.btnMarkExpertise.Name = "btnMarkExpertise"
        Me.btnMarkExpertise.Size = New System.Drawing.Size(92, 25)
        Me.btnMarkExpertise.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.btnMarkExpertise.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.btnMarkExpertise.TabIndex = 7
        Me.btnMarkExpertise.Values.Image = CType(resources.GetObject("btnMarkExpertise.Values.Image"), System.Drawing.Image)
        Me.btnMarkExpertise.Values.Text = "A expertiser"
        '
        'KryptonLabel5
        '
        Me.KryptonLabel5.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitlePanel
        Me.KryptonLabel5.Location = New System.Drawing.Point(3, 3)
        Me.KryptonLabel5.Name = "KryptonLabel5"
        Me.KryptonLabel5.Size = New System.Drawing.Size(392, 24)
        Me.KryptonLabel5.TabIndex = 0
        Me.KryptonLabel5.Values.Text = "Liste des cheptels en anomalie dans BELLEMEX"
        '
        'ctlDepartement
        '
        Me.ctlDepartement.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ctlDepartement.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.ThemeKrypton
        Me.ctlDepartement.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlDepartement.Location = New System.Drawing.Point(491, 33)
        Me.ctlDepartement.Name = "ctlDepartement"
        Me.ctlDepartement.Size = New System.Drawing.Size(120, 18)
        Me.ctlDepartement.TabIndex = 2
        Me.ctlDepartement.Titre = "Dept."
        '
        'VerifCheptelsBellemex
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BanniereImage = Nothing
        Me.ClientSize = New System.Drawing.Size(1007, 620)
        Me.Controls.Add(Me.KryptonGroup2)
        Me.Controls.Add(Me.KryptonGroup1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(943, 629)
        Me.Name = "VerifCheptelsBellemex"
        Me.ShowStatusStrip = True
        Me.Text = "Maintenance - Vérification des cheptels dans BELLEMEX"
        Me.Controls.SetChildIndex(Me.KryptonGroup1, 0)
        Me.Controls.SetChildIndex(Me.KryptonGroup2, 0)
        CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup1.Panel.ResumeLayout(False)
        Me.KryptonGroup1.Panel.PerformLayout()
        CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup1.ResumeLayout(False)
        CType(Me.cmbEspece, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup2.Panel.ResumeLayout(False)
        Me.KryptonGroup2.Panel.PerformLayout()
        CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup2.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.dGridCheptels, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dBindCheptels, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.hdrGrDetail.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.hdrGrDetail.Panel.ResumeLayout(False)
        CType(Me.hdrGrDetail, System.ComponentModel.ISupportInitialize).EndInit()
        Me.hdrGrDetail.ResumeLayout(False)
        CType(Me.LabeledTextBox7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picVolailles, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picPorcins, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picOvins, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picCaprins, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picBovins, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LabeledTextBox6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LabeledTextBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LabeledTextBox5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LabeledTextBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LabeledTextBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LabeledTextBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panBoutonsStatut.ResumeLayout(False)
        Me.panBoutonsStatut.PerformLayout()
        CType(Me.ctlDepartement, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents Btn_Fermer As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents dial_Folder As System.Windows.Forms.FolderBrowserDialog
    Private WithEvents KryptonGroup1 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents KryptonLabel2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonLabel3 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonGroup2 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents KryptonLabel5 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents dGridCheptels As GallaTor.Winforms.Krypton.Controls.DataGridView
    Private WithEvents dBindCheptels As System.Windows.Forms.BindingSource
    Private WithEvents ctlDepartement As Lordaren.Winforms.Krypton.Controls.DepartementSelector
    Private WithEvents Btn_Rechercher As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents cmbEspece As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
    Private WithEvents btnMarkContacter As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents btnMarkExpertise As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents btnMarkDossierEnvoye As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents btnMarkTraite As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents btnOterStatut As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents KryptonLabel4 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents btnMarkVoirInterne As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents colIconeStatut As GallaTor.Winforms.Krypton.Controls.DataGridViewIconColumn
    Friend WithEvents colCheptelFormatted As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCodeEntrepriseBellemex As System.Windows.Forms.DataGridViewLinkColumn
    Friend WithEvents colNomEleveur As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCommuneEleveur As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colEstBovins As GallaTor.Winforms.Krypton.Controls.DataGridViewIconColumn
    Friend WithEvents colEstOvins As GallaTor.Winforms.Krypton.Controls.DataGridViewIconColumn
    Friend WithEvents colEstCaprins As GallaTor.Winforms.Krypton.Controls.DataGridViewIconColumn
    Friend WithEvents colEstPorcins As GallaTor.Winforms.Krypton.Controls.DataGridViewIconColumn
    Friend WithEvents colEstVolailles As GallaTor.Winforms.Krypton.Controls.DataGridViewIconColumn
    Friend WithEvents colCategorie As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCodeAnomalieString As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colLibelleAnomalie As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents ckOnlyWithoutStatut As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents panBoutonsStatut As System.Windows.Forms.Panel
    Friend WithEvents LabeledTextBox6 As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Friend WithEvents LabeledTextBox5 As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Friend WithEvents LabeledTextBox4 As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Friend WithEvents LabeledTextBox3 As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Friend WithEvents LabeledTextBox2 As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Friend WithEvents LabeledTextBox1 As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Friend WithEvents hdrGrDetail As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents btnSpecDetailCheptel As ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup
    Friend WithEvents picVolailles As System.Windows.Forms.PictureBox
    Friend WithEvents picPorcins As System.Windows.Forms.PictureBox
    Friend WithEvents picOvins As System.Windows.Forms.PictureBox
    Friend WithEvents picCaprins As System.Windows.Forms.PictureBox
    Friend WithEvents picBovins As System.Windows.Forms.PictureBox
    Private WithEvents btnGotoBellemex As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents LabeledTextBox7 As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents btnMarkIgnorer As ComponentFactory.Krypton.Toolkit.KryptonButton
End Class
End Namespace
