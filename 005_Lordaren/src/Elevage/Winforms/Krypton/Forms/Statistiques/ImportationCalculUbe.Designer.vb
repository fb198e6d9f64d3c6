Imports GallaTor.Winforms.Krypton.Forms
Imports GallaTor.Winforms.Krypton.Controls
Imports ComponentFactory.Krypton.Toolkit
Namespace Elevage.Winforms.Krypton.Forms.Statistiques
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("WinformsGenerator", "1.0.0.0")> _
Partial Class ImportationCalculUbe
    Inherits BaseForm

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ImportationCalculUbe))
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
        Me.Txt_NomFeuille = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.Lbl_NomFeuille = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.TxtFile_FichierUbeGeremie = New GallaTor.Winforms.Krypton.Controls.LabeledOpenFileTextBox()
        Me.Btn_Rechercher = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Btn_Fermer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.dGrid_Cotisations = New GallaTor.Winforms.Krypton.Controls.DataGridView()
        Me.colCheptel = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCotisationBovine = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCotisationOvine = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCotisationCaprine = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colNombreJoursVache = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colNombreJoursGenisse = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colNombreJoursMale = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colUbeVache = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colUbeAutresBovins = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colNombreOvinsLait = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colNombreOvinsViande = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colNombreOvinsEngraissement = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colUbeOvinsReproducteurs = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colUbeOvinsEngraissement = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colNombreCaprinsLait = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colNombreCaprinsViande = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colNombreCaprinsEngraissement = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colUbeCaprinsReproducteurs = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colUbeCaprinsEngraissement = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colDepartement = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dBind_DonneesUbeGeremie = New System.Windows.Forms.BindingSource(Me.components)
        Me.Btn_Integration = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.KryptonGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
        Me.ctlDepartement = New Lordaren.Winforms.Krypton.Controls.DepartementSelector()
        Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonGroup2 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
        Me.KryptonLabel2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonGroup3 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
        Me.ctlAnnee = New GallaTor.Winforms.Krypton.Controls.AnneeSelector()
        Me.KryptonLabel3 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        CType(Me.TxtFile_FichierUbeGeremie, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dGrid_Cotisations, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dBind_DonneesUbeGeremie, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonGroup1.Panel.SuspendLayout()
        Me.KryptonGroup1.SuspendLayout()
        CType(Me.ctlDepartement, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonGroup2.Panel.SuspendLayout()
        Me.KryptonGroup2.SuspendLayout()
        CType(Me.KryptonGroup3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup3.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonGroup3.Panel.SuspendLayout()
        Me.KryptonGroup3.SuspendLayout()
        CType(Me.ctlAnnee, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Txt_NomFeuille
        '
        Me.Txt_NomFeuille.Location = New System.Drawing.Point(316, 59)
        Me.Txt_NomFeuille.Name = "Txt_NomFeuille"
        Me.Txt_NomFeuille.Size = New System.Drawing.Size(118, 20)
        Me.Txt_NomFeuille.TabIndex = 9
        '
        'Lbl_NomFeuille
        '
        Me.Lbl_NomFeuille.Location = New System.Drawing.Point(4, 60)
        Me.Lbl_NomFeuille.Name = "Lbl_NomFeuille"
        Me.Lbl_NomFeuille.Size = New System.Drawing.Size(293, 16)
        Me.Lbl_NomFeuille.TabIndex = 8
        Me.Lbl_NomFeuille.Values.Text = "Nom de la feuille Excel contenant les données à charger"
        '
        'TxtFile_FichierUbeGeremie
        '
        Me.TxtFile_FichierUbeGeremie.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Panel
        Me.TxtFile_FichierUbeGeremie.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtFile_FichierUbeGeremie.LabelText = "Chemin du fichier Excel"
        Me.TxtFile_FichierUbeGeremie.Location = New System.Drawing.Point(4, 33)
        Me.TxtFile_FichierUbeGeremie.Name = "TxtFile_FichierUbeGeremie"
        Me.TxtFile_FichierUbeGeremie.ReadOnly = True
        Me.TxtFile_FichierUbeGeremie.Size = New System.Drawing.Size(642, 19)
        Me.TxtFile_FichierUbeGeremie.TabIndex = 6
        '
        'Btn_Rechercher
        '
        Me.Btn_Rechercher.Location = New System.Drawing.Point(652, 53)
        Me.Btn_Rechercher.Name = "Btn_Rechercher"
        Me.Btn_Rechercher.Size = New System.Drawing.Size(89, 26)
        Me.Btn_Rechercher.TabIndex = 4
        Me.Btn_Rechercher.Values.Image = CType(resources.GetObject("Btn_Rechercher.Values.Image"), System.Drawing.Image)
        Me.Btn_Rechercher.Values.Text = "Rechercher"
        '
        'Btn_Fermer
        '
        Me.Btn_Fermer.Location = New System.Drawing.Point(652, 23)
        Me.Btn_Fermer.Name = "Btn_Fermer"
        Me.Btn_Fermer.Size = New System.Drawing.Size(89, 25)
        Me.Btn_Fermer.TabIndex = 5
        Me.Btn_Fermer.Values.Image = CType(resources.GetObject("Btn_Fermer.Values.Image"), System.Drawing.Image)
        Me.Btn_Fermer.Values.Text = "Fermer"
        '
        'dGrid_Cotisations
        '
        Me.dGrid_Cotisations.AllowUserToAddRows = False
        Me.dGrid_Cotisations.AllowUserToDeleteRows = False
        Me.dGrid_Cotisations.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(198, Byte), Integer))
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.White
        Me.dGrid_Cotisations.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dGrid_Cotisations.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dGrid_Cotisations.AutoGenerateColumns = False
        Me.dGrid_Cotisations.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colCheptel, Me.colCotisationBovine, Me.colCotisationOvine, Me.colCotisationCaprine, Me.colNombreJoursVache, Me.colNombreJoursGenisse, Me.colNombreJoursMale, Me.colUbeVache, Me.colUbeAutresBovins, Me.colNombreOvinsLait, Me.colNombreOvinsViande, Me.colNombreOvinsEngraissement, Me.colUbeOvinsReproducteurs, Me.colUbeOvinsEngraissement, Me.colNombreCaprinsLait, Me.colNombreCaprinsViande, Me.colNombreCaprinsEngraissement, Me.colUbeCaprinsReproducteurs, Me.colUbeCaprinsEngraissement, Me.colDepartement})
        Me.dGrid_Cotisations.DataSource = Me.dBind_DonneesUbeGeremie
        Me.dGrid_Cotisations.DisableContextMenu = False
        Me.dGrid_Cotisations.DisableTopLeftMenu = False
        Me.dGrid_Cotisations.Location = New System.Drawing.Point(3, 33)
        Me.dGrid_Cotisations.Name = "dGrid_Cotisations"
        Me.dGrid_Cotisations.ReadOnly = True
        Me.dGrid_Cotisations.RowHeadersWidth = 20
        Me.dGrid_Cotisations.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dGrid_Cotisations.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dGrid_Cotisations.Size = New System.Drawing.Size(741, 287)
        Me.dGrid_Cotisations.TabIndex = 0
        '
        'colCheptel
        '
        Me.colCheptel.DataPropertyName = "NumeroCheptelComplet"
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.colCheptel.DefaultCellStyle = DataGridViewCellStyle2
        Me.colCheptel.HeaderText = "Cheptel"
        Me.colCheptel.Name = "colCheptel"
        Me.colCheptel.ReadOnly = True
        '
        'colCotisationBovine
        '
        Me.colCotisationBovine.DataPropertyName = "CotisationBovine"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle3.Format = "C2"
        Me.colCotisationBovine.DefaultCellStyle = DataGridViewCellStyle3
        Me.colCotisationBovine.HeaderText = "Cotis. Bovine"
        Me.colCotisationBovine.Name = "colCotisationBovine"
        Me.colCotisationBovine.ReadOnly = True
        '
        'colCotisationOvine
        '
        Me.colCotisationOvine.DataPropertyName = "CotisationOvine"
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle4.Format = "C2"
        Me.colCotisationOvine.DefaultCellStyle = DataGridViewCellStyle4
        Me.colCotisationOvine.HeaderText = "Cotis. Ovine"
        Me.colCotisationOvine.Name = "colCotisationOvine"
        Me.colCotisationOvine.ReadOnly = True
        '
        'colCotisationCaprine
        '
        Me.colCotisationCaprine.DataPropertyName = "CotisationCaprine"
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle5.Format = "C2"
        Me.colCotisationCaprine.DefaultCellStyle = DataGridViewCellStyle5
        Me.colCotisationCaprine.HeaderText = "Cotis. Caprine"
        Me.colCotisationCaprine.Name = "colCotisationCaprine"
        Me.colCotisationCaprine.ReadOnly = True
        '
        'colNombreJoursVache
        '
        Me.colNombreJoursVache.DataPropertyName = "NombreJoursVache"
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle6.Format = "N0"
        DataGridViewCellStyle6.NullValue = Nothing
        Me.colNombreJoursVache.DefaultCellStyle = DataGridViewCellStyle6
        Me.colNombreJoursVache.HeaderText = "Nb Jours Vache"
        Me.colNombreJoursVache.Name = "colNombreJoursVache"
        Me.colNombreJoursVache.ReadOnly = True
        '
        'colNombreJoursGenisse
        '
        Me.colNombreJoursGenisse.DataPropertyName = "NombreJoursGenisse"
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle7.Format = "N0"
        Me.colNombreJoursGenisse.DefaultCellStyle = DataGridViewCellStyle7
        Me.colNombreJoursGenisse.HeaderText = "Nb Jours Genisse"
        Me.colNombreJoursGenisse.Name = "colNombreJoursGenisse"
        Me.colNombreJoursGenisse.ReadOnly = True
        '
        'colNombreJoursMale
        '
        Me.colNombreJoursMale.DataPropertyName = "NombreJoursMale"
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle8.Format = "N0"
        Me.colNombreJoursMale.DefaultCellStyle = DataGridViewCellStyle8
        Me.colNombreJoursMale.HeaderText = "Nb Jours Male"
        Me.colNombreJoursMale.Name = "colNombreJoursMale"
        Me.colNombreJoursMale.ReadOnly = True
        '
        'colUbeVache
        '
        Me.colUbeVache.DataPropertyName = "UbeVache"
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle9.Format = "N2"
        Me.colUbeVache.DefaultCellStyle = DataGridViewCellStyle9
        Me.colUbeVache.HeaderText = "UBE Vache"
        Me.colUbeVache.Name = "colUbeVache"
        Me.colUbeVache.ReadOnly = True
        '
        'colUbeAutresBovins
        '
        Me.colUbeAutresBovins.DataPropertyName = "UbeAutresBovins"
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle10.Format = "N2"
        Me.colUbeAutresBovins.DefaultCellStyle = DataGridViewCellStyle10
        Me.colUbeAutresBovins.HeaderText = "UBE Autres Bovins"
        Me.colUbeAutresBovins.Name = "colUbeAutresBovins"
        Me.colUbeAutresBovins.ReadOnly = True
        '
        'colNombreOvinsLait
        '
        Me.colNombreOvinsLait.DataPropertyName = "NombreOvinsLait"
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle11.Format = "N0"
        Me.colNombreOvinsLait.DefaultCellStyle = DataGridViewCellStyle11
        Me.colNombreOvinsLait.HeaderText = "Nb Ovins Lait"
        Me.colNombreOvinsLait.Name = "colNombreOvinsLait"
        Me.colNombreOvinsLait.ReadOnly = True
        '
        'colNombreOvinsViande
        '
        Me.colNombreOvinsViande.DataPropertyName = "NombreOvinsViande"
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle12.Format = "N0"
        Me.colNombreOvinsViande.DefaultCellStyle = DataGridViewCellStyle12
        Me.colNombreOvinsViande.HeaderText = "Nb Ovins Viande"
        Me.colNombreOvinsViande.Name = "colNombreOvinsViande"
        Me.colNombreOvinsViande.ReadOnly = True
        '
        'colNombreOvinsEngraissement
        '
        Me.colNombreOvinsEngraissement.DataPropertyName = "NombreOvinsEngraissement"
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle13.Format = "N0"
        Me.colNombreOvinsEngraissement.DefaultCellStyle = DataGridViewCellStyle13
        Me.colNombreOvinsEngraissement.HeaderText = "Nb Ovins Engr."
        Me.colNombreOvinsEngraissement.Name = "colNombreOvinsEngraissement"
        Me.colNombreOvinsEngraissement.ReadOnly = True
        '
        'colUbeOvinsReproducteurs
        '
        Me.colUbeOvinsReproducteurs.DataPropertyName = "UbeOvinsReproducteurs"
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle14.Format = "N2"
        Me.colUbeOvinsReproducteurs.DefaultCellStyle = DataGridViewCellStyle14
        Me.colUbeOvinsReproducteurs.HeaderText = "UBE Ovins Repro."
        Me.colUbeOvinsReproducteurs.Name = "colUbeOvinsReproducteurs"
        Me.colUbeOvinsReproducteurs.ReadOnly = True
        '
        'colUbeOvinsEngraissement
        '
        Me.colUbeOvinsEngraissement.DataPropertyName = "UbeOvinsEngraissement"
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle15.Format = "N2"
        Me.colUbeOvinsEngraissement.DefaultCellStyle = DataGridViewCellStyle15
        Me.colUbeOvinsEngraissement.HeaderText = "UBE Ovins Engr."
        Me.colUbeOvinsEngraissement.Name = "colUbeOvinsEngraissement"
        Me.colUbeOvinsEngraissement.ReadOnly = True
        '
        'colNombreCaprinsLait
        '
        Me.colNombreCaprinsLait.DataPropertyName = "NombreCaprinsLait"
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle16.Format = "N0"
        Me.colNombreCaprinsLait.DefaultCellStyle = DataGridViewCellStyle16
        Me.colNombreCaprinsLait.HeaderText = "Nb. Caprins Lait"
        Me.colNombreCaprinsLait.Name = "colNombreCaprinsLait"
        Me.colNombreCaprinsLait.ReadOnly = True
        '
        'colNombreCaprinsViande
        '
        Me.colNombreCaprinsViande.DataPropertyName = "NombreCaprinsViande"
        DataGridViewCellStyle17.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle17.Format = "N0"
        Me.colNombreCaprinsViande.DefaultCellStyle = DataGridViewCellStyle17
        Me.colNombreCaprinsViande.HeaderText = "Nb. Caprins Viande"
        Me.colNombreCaprinsViande.Name = "colNombreCaprinsViande"
        Me.colNombreCaprinsViande.ReadOnly = True
        '
        'colNombreCaprinsEngraissement
        '
        Me.colNombreCaprinsEngraissement.DataPropertyName = "NombreCaprinsEngraissement"
        DataGridViewCellStyle18.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle18.Format = "N0"
        Me.colNombreCaprinsEngraissement.DefaultCellStyle = DataGridViewCellStyle18
        Me.colNombreCaprinsEngraissement.HeaderText = "Nb Caprins Engr."
        Me.colNombreCaprinsEngraissement.Name = "colNombreCaprinsEngraissement"
        Me.colNombreCaprinsEngraissement.ReadOnly = True
        '
        'colUbeCaprinsReproducteurs
        '
        Me.colUbeCaprinsReproducteurs.DataPropertyName = "UbeCaprinsReproducteurs"
        DataGridViewCellStyle19.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle19.Format = "N2"
        Me.colUbeCaprinsReproducteurs.DefaultCellStyle = DataGridViewCellStyle19
        Me.colUbeCaprinsReproducteurs.HeaderText = "UBE Caprins Repro."
        Me.colUbeCaprinsReproducteurs.Name = "colUbeCaprinsReproducteurs"
        Me.colUbeCaprinsReproducteurs.ReadOnly = True
        '
        'colUbeCaprinsEngraissement
        '
        Me.colUbeCaprinsEngraissement.DataPropertyName = "UbeCaprinsEngraissement"
        DataGridViewCellStyle20.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle20.Format = "N2"
        Me.colUbeCaprinsEngraissement.DefaultCellStyle = DataGridViewCellStyle20
        Me.colUbeCaprinsEngraissement.HeaderText = "UBE Caprins Engr."
        Me.colUbeCaprinsEngraissement.Name = "colUbeCaprinsEngraissement"
        Me.colUbeCaprinsEngraissement.ReadOnly = True
        '
        'colDepartement
        '
        Me.colDepartement.DataPropertyName = "LibelleDepartement"
        DataGridViewCellStyle21.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.colDepartement.DefaultCellStyle = DataGridViewCellStyle21
        Me.colDepartement.HeaderText = "Département"
        Me.colDepartement.Name = "colDepartement"
        Me.colDepartement.ReadOnly = True
        '
        'dBind_DonneesUbeGeremie
        '
        Me.dBind_DonneesUbeGeremie.AllowNew = True
        Me.dBind_DonneesUbeGeremie.DataSource = GetType(Lordaren.Elevage.Objets.Statistiques.ImportCalculUbe)
        '
        'Btn_Integration
        '
        Me.Btn_Integration.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btn_Integration.Location = New System.Drawing.Point(261, 28)
        Me.Btn_Integration.Name = "Btn_Integration"
        Me.Btn_Integration.Size = New System.Drawing.Size(479, 26)
        Me.Btn_Integration.TabIndex = 4
        Me.Btn_Integration.Values.Image = CType(resources.GetObject("Btn_Integration.Values.Image"), System.Drawing.Image)
        Me.Btn_Integration.Values.Text = "INTEGRER LES NOUVELLES DONNEES BRUTES DE CALCUL UBE DANS LA BASE"
        '
        'KryptonGroup1
        '
        Me.KryptonGroup1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.KryptonGroup1.Location = New System.Drawing.Point(5, 5)
        Me.KryptonGroup1.Name = "KryptonGroup1"
        '
        'KryptonGroup1.Panel
        '
        Me.KryptonGroup1.Panel.Controls.Add(Me.ctlDepartement)
        Me.KryptonGroup1.Panel.Controls.Add(Me.Txt_NomFeuille)
        Me.KryptonGroup1.Panel.Controls.Add(Me.KryptonLabel1)
        Me.KryptonGroup1.Panel.Controls.Add(Me.Lbl_NomFeuille)
        Me.KryptonGroup1.Panel.Controls.Add(Me.TxtFile_FichierUbeGeremie)
        Me.KryptonGroup1.Panel.Controls.Add(Me.Btn_Fermer)
        Me.KryptonGroup1.Panel.Controls.Add(Me.Btn_Rechercher)
        Me.KryptonGroup1.Size = New System.Drawing.Size(754, 93)
        Me.KryptonGroup1.StateCommon.Border.DrawBorders = ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.All
        Me.KryptonGroup1.StateCommon.Border.Rounding = 7
        Me.KryptonGroup1.TabIndex = 3
        '
        'ctlDepartement
        '
        Me.ctlDepartement.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Panel
        Me.ctlDepartement.Departement = GallaTor.Objets.References.Departement.AUCUN
        Me.ctlDepartement.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlDepartement.Location = New System.Drawing.Point(440, 58)
        Me.ctlDepartement.Name = "ctlDepartement"
        Me.ctlDepartement.Size = New System.Drawing.Size(206, 18)
        Me.ctlDepartement.TabIndex = 12
        '
        'KryptonLabel1
        '
        Me.KryptonLabel1.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
        Me.KryptonLabel1.Location = New System.Drawing.Point(3, 3)
        Me.KryptonLabel1.Name = "KryptonLabel1"
        Me.KryptonLabel1.Size = New System.Drawing.Size(318, 24)
        Me.KryptonLabel1.TabIndex = 0
        Me.KryptonLabel1.Values.Text = "Paramètres généraux de récupération"
        '
        'KryptonGroup2
        '
        Me.KryptonGroup2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.KryptonGroup2.Location = New System.Drawing.Point(5, 104)
        Me.KryptonGroup2.Name = "KryptonGroup2"
        '
        'KryptonGroup2.Panel
        '
        Me.KryptonGroup2.Panel.Controls.Add(Me.dGrid_Cotisations)
        Me.KryptonGroup2.Panel.Controls.Add(Me.KryptonLabel2)
        Me.KryptonGroup2.Size = New System.Drawing.Size(754, 329)
        Me.KryptonGroup2.StateCommon.Border.DrawBorders = ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.All
        Me.KryptonGroup2.StateCommon.Border.Rounding = 7
        Me.KryptonGroup2.TabIndex = 4
        '
        'KryptonLabel2
        '
        Me.KryptonLabel2.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
        Me.KryptonLabel2.Location = New System.Drawing.Point(3, 3)
        Me.KryptonLabel2.Name = "KryptonLabel2"
        Me.KryptonLabel2.Size = New System.Drawing.Size(287, 24)
        Me.KryptonLabel2.TabIndex = 1
        Me.KryptonLabel2.Values.Text = "Liste des données du fichier Excel"
        '
        'KryptonGroup3
        '
        Me.KryptonGroup3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.KryptonGroup3.Location = New System.Drawing.Point(5, 439)
        Me.KryptonGroup3.Name = "KryptonGroup3"
        '
        'KryptonGroup3.Panel
        '
        Me.KryptonGroup3.Panel.Controls.Add(Me.ctlAnnee)
        Me.KryptonGroup3.Panel.Controls.Add(Me.KryptonLabel3)
        Me.KryptonGroup3.Panel.Controls.Add(Me.Btn_Integration)
        Me.KryptonGroup3.Size = New System.Drawing.Size(754, 69)
        Me.KryptonGroup3.StateCommon.Border.DrawBorders = ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.All
        Me.KryptonGroup3.StateCommon.Border.Rounding = 7
        Me.KryptonGroup3.TabIndex = 5
        '
        'ctlAnnee
        '
        Me.ctlAnnee.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Panel
        Me.ctlAnnee.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlAnnee.Location = New System.Drawing.Point(4, 33)
        Me.ctlAnnee.Name = "ctlAnnee"
        Me.ctlAnnee.Size = New System.Drawing.Size(234, 21)
        Me.ctlAnnee.TabIndex = 11
        Me.ctlAnnee.Titre = "Année d'intégration des données"
        '
        'KryptonLabel3
        '
        Me.KryptonLabel3.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
        Me.KryptonLabel3.Location = New System.Drawing.Point(3, 3)
        Me.KryptonLabel3.Name = "KryptonLabel3"
        Me.KryptonLabel3.Size = New System.Drawing.Size(348, 24)
        Me.KryptonLabel3.TabIndex = 2
        Me.KryptonLabel3.Values.Text = "Paramètres du traitement de récupération"
        '
        'ImportationCalculUbe
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(760, 535)
        Me.Controls.Add(Me.KryptonGroup3)
        Me.Controls.Add(Me.KryptonGroup2)
        Me.Controls.Add(Me.KryptonGroup1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(768, 569)
        Me.Name = "ImportationCalculUbe"
        Me.ShowStatusStrip = True
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Cotisations - Récupération du calcul Ube de GEREMIE"
        Me.Controls.SetChildIndex(Me.KryptonGroup1, 0)
        Me.Controls.SetChildIndex(Me.KryptonGroup2, 0)
        Me.Controls.SetChildIndex(Me.KryptonGroup3, 0)
        CType(Me.TxtFile_FichierUbeGeremie, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dGrid_Cotisations, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dBind_DonneesUbeGeremie, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup1.Panel.ResumeLayout(False)
        Me.KryptonGroup1.Panel.PerformLayout()
        CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup1.ResumeLayout(False)
        CType(Me.ctlDepartement, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup2.Panel.ResumeLayout(False)
        Me.KryptonGroup2.Panel.PerformLayout()
        CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup2.ResumeLayout(False)
        CType(Me.KryptonGroup3.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup3.Panel.ResumeLayout(False)
        Me.KryptonGroup3.Panel.PerformLayout()
        CType(Me.KryptonGroup3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup3.ResumeLayout(False)
        CType(Me.ctlAnnee, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private WithEvents Btn_Fermer As KryptonButton
    Private WithEvents dBind_DonneesUbeGeremie As System.Windows.Forms.BindingSource
    Private WithEvents dGrid_Cotisations As GallaTor.Winforms.Krypton.Controls.DataGridView
    Private WithEvents Btn_Rechercher As KryptonButton
    Private WithEvents Btn_Integration As KryptonButton
    Private WithEvents TxtFile_FichierUbeGeremie As LabeledOpenFileTextBox
    Private WithEvents Col_DtPassage As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents Col_DtEncaissement As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents Col_NbIPG As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents Col_NbGDS As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents Col_NbFDSEA As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents Txt_NomFeuille As KryptonTextBox
    Private WithEvents Lbl_NomFeuille As KryptonLabel
    Private WithEvents KryptonGroup1 As KryptonGroup
    Private WithEvents KryptonLabel1 As KryptonLabel
    Private WithEvents KryptonGroup2 As KryptonGroup
    Private WithEvents KryptonLabel2 As KryptonLabel
    Private WithEvents KryptonGroup3 As KryptonGroup
    Private WithEvents KryptonLabel3 As KryptonLabel
    Private WithEvents ctlAnnee As AnneeSelector
    Private WithEvents ctlDepartement As Lordaren.Winforms.Krypton.Controls.DepartementSelector
    Private WithEvents colCheptel As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents colCotisationBovine As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents colCotisationOvine As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents colCotisationCaprine As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents colNombreJoursVache As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents colNombreJoursGenisse As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents colNombreJoursMale As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents colUbeVache As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents colUbeAutresBovins As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents colNombreOvinsLait As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents colNombreOvinsViande As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents colNombreOvinsEngraissement As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents colUbeOvinsReproducteurs As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents colUbeOvinsEngraissement As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents colNombreCaprinsLait As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents colNombreCaprinsViande As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents colNombreCaprinsEngraissement As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents colUbeCaprinsReproducteurs As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents colUbeCaprinsEngraissement As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents colDepartement As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
End Namespace
