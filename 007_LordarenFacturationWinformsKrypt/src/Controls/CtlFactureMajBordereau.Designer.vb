Namespace Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("WinformsDesigner", "1.0.0.0")>
Partial Public NotInheritable Class CtlFactureMajBordereau
    Inherits GallaTor.Winforms.Krypton.Controls.KryptonUserControl

    Private WithEvents Btn_NewBord As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Btn_EffacerBord As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Btn_SupprimerBord As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents dBindBordereau As System.Windows.Forms.BindingSource
    Private WithEvents Lbl_IDBordereau As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents Btn_OterValidationBord As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Btn_ValiderBord As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Btn_ConstituerBord As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Btn_Imprimer As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Lbl_Titre As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents cmbModePaiement As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
    Private WithEvents cmbTypeCotisation As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
    Private WithEvents txtSommeTotale As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents txtNbPaiements As GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox
    Private WithEvents txtNumOrdre As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents txtNbMaxPaiements As GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox
    Private WithEvents txtDtEmission As GallaTor.Winforms.Krypton.Controls.LabeledDateSelector
    Private WithEvents txtDtValidation As GallaTor.Winforms.Krypton.Controls.LabeledDateSelector
    Private WithEvents cmbEspece As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
    Private WithEvents ctlAnneeComptable As GallaTor.Winforms.Krypton.Controls.AnneeSelector
    Private WithEvents ctlCampagne As GallaTor.Winforms.Krypton.Controls.AnneeSelector
    Private WithEvents cmbModeTri As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
    Private WithEvents Btn_ExporterMuse As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Btn_MajTitres As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Btn_ViewDetail As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents txtDtTransFichierCompta As GallaTor.Winforms.Krypton.Controls.LabeledDateSelector
    Private WithEvents txtUserTransFichierCompta As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents dial_Folder As System.Windows.Forms.FolderBrowserDialog
    Private WithEvents txtNumRemise As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private components As System.ComponentModel.IContainer

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Required method for Designer support - do not modify
    ''' the contents of this method with the code editor.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CtlFactureMajBordereau))
        Me.Btn_ConstituerBord = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Btn_Imprimer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Btn_OterValidationBord = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Btn_ValiderBord = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Lbl_IDBordereau = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Btn_NewBord = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Btn_EffacerBord = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Btn_SupprimerBord = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Lbl_Titre = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.cmbModePaiement = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
        Me.cmbTypeCotisation = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
        Me.txtSommeTotale = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.txtNbPaiements = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
        Me.txtNumOrdre = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.txtNbMaxPaiements = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
        Me.txtDtEmission = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
        Me.txtDtValidation = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
        Me.cmbEspece = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
        Me.ctlAnneeComptable = New GallaTor.Winforms.Krypton.Controls.AnneeSelector()
        Me.ctlCampagne = New GallaTor.Winforms.Krypton.Controls.AnneeSelector()
        Me.cmbModeTri = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
        Me.Btn_ExporterMuse = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Btn_MajTitres = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Btn_ViewDetail = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.txtDtTransFichierCompta = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
        Me.txtUserTransFichierCompta = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.dial_Folder = New System.Windows.Forms.FolderBrowserDialog()
        Me.txtNumRemise = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.dBindBordereau = New System.Windows.Forms.BindingSource(Me.components)
        CType(Me.cmbModePaiement, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbTypeCotisation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtSommeTotale, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtNbPaiements, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtNumOrdre, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtNbMaxPaiements, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDtEmission, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDtValidation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbEspece, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ctlAnneeComptable, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ctlCampagne, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbModeTri, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDtTransFichierCompta, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtUserTransFichierCompta, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtNumRemise, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dBindBordereau, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Btn_ConstituerBord
        '
        Me.Btn_ConstituerBord.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Btn_ConstituerBord.Location = New System.Drawing.Point(220, 140)
        Me.Btn_ConstituerBord.Name = "Btn_ConstituerBord"
        Me.Btn_ConstituerBord.Size = New System.Drawing.Size(171, 26)
        Me.Btn_ConstituerBord.TabIndex = 21
        Me.Btn_ConstituerBord.Values.Image = CType(resources.GetObject("Btn_ConstituerBord.Values.Image"), System.Drawing.Image)
        Me.Btn_ConstituerBord.Values.Text = "Constituer ce bordereau"
        '
        'Btn_Imprimer
        '
        Me.Btn_Imprimer.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Btn_Imprimer.Location = New System.Drawing.Point(230, 140)
        Me.Btn_Imprimer.Name = "Btn_Imprimer"
        Me.Btn_Imprimer.Size = New System.Drawing.Size(149, 26)
        Me.Btn_Imprimer.TabIndex = 22
        Me.Btn_Imprimer.Values.Image = CType(resources.GetObject("Btn_Imprimer.Values.Image"), System.Drawing.Image)
        Me.Btn_Imprimer.Values.Text = "Imprimer le bordereau"
        '
        'Btn_OterValidationBord
        '
        Me.Btn_OterValidationBord.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_OterValidationBord.Location = New System.Drawing.Point(518, 80)
        Me.Btn_OterValidationBord.Name = "Btn_OterValidationBord"
        Me.Btn_OterValidationBord.Size = New System.Drawing.Size(85, 26)
        Me.Btn_OterValidationBord.TabIndex = 15
        Me.Btn_OterValidationBord.Values.Image = CType(resources.GetObject("Btn_OterValidationBord.Values.Image"), System.Drawing.Image)
        Me.Btn_OterValidationBord.Values.Text = "Oter valid."
        '
        'Btn_ValiderBord
        '
        Me.Btn_ValiderBord.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_ValiderBord.Location = New System.Drawing.Point(517, 80)
        Me.Btn_ValiderBord.Name = "Btn_ValiderBord"
        Me.Btn_ValiderBord.Size = New System.Drawing.Size(86, 26)
        Me.Btn_ValiderBord.TabIndex = 13
        Me.Btn_ValiderBord.Values.Image = CType(resources.GetObject("Btn_ValiderBord.Values.Image"), System.Drawing.Image)
        Me.Btn_ValiderBord.Values.Text = "Valider"
        '
        'Lbl_IDBordereau
        '
        Me.Lbl_IDBordereau.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Lbl_IDBordereau.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_IDBordereau.ForeColor = System.Drawing.Color.Purple
        Me.Lbl_IDBordereau.Location = New System.Drawing.Point(561, 4)
        Me.Lbl_IDBordereau.Name = "Lbl_IDBordereau"
        Me.Lbl_IDBordereau.Size = New System.Drawing.Size(45, 16)
        Me.Lbl_IDBordereau.TabIndex = 1
        Me.Lbl_IDBordereau.Values.Text = "ID : {0}"
        '
        'Btn_NewBord
        '
        Me.Btn_NewBord.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Btn_NewBord.Location = New System.Drawing.Point(3, 140)
        Me.Btn_NewBord.Name = "Btn_NewBord"
        Me.Btn_NewBord.Size = New System.Drawing.Size(80, 26)
        Me.Btn_NewBord.TabIndex = 19
        Me.Btn_NewBord.Values.Image = CType(resources.GetObject("Btn_NewBord.Values.Image"), System.Drawing.Image)
        Me.Btn_NewBord.Values.Text = "Nouveau"
        '
        'Btn_EffacerBord
        '
        Me.Btn_EffacerBord.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_EffacerBord.Location = New System.Drawing.Point(517, 140)
        Me.Btn_EffacerBord.Name = "Btn_EffacerBord"
        Me.Btn_EffacerBord.Size = New System.Drawing.Size(85, 26)
        Me.Btn_EffacerBord.TabIndex = 24
        Me.Btn_EffacerBord.Values.Image = CType(resources.GetObject("Btn_EffacerBord.Values.Image"), System.Drawing.Image)
        Me.Btn_EffacerBord.Values.Text = "Effacer"
        '
        'Btn_SupprimerBord
        '
        Me.Btn_SupprimerBord.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_SupprimerBord.Location = New System.Drawing.Point(426, 80)
        Me.Btn_SupprimerBord.Name = "Btn_SupprimerBord"
        Me.Btn_SupprimerBord.Size = New System.Drawing.Size(85, 26)
        Me.Btn_SupprimerBord.TabIndex = 14
        Me.Btn_SupprimerBord.Values.Image = CType(resources.GetObject("Btn_SupprimerBord.Values.Image"), System.Drawing.Image)
        Me.Btn_SupprimerBord.Values.Text = "Supprimer"
        '
        'Lbl_Titre
        '
        Me.Lbl_Titre.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
        Me.Lbl_Titre.Location = New System.Drawing.Point(3, 3)
        Me.Lbl_Titre.Name = "Lbl_Titre"
        Me.Lbl_Titre.Size = New System.Drawing.Size(301, 24)
        Me.Lbl_Titre.TabIndex = 0
        Me.Lbl_Titre.Values.Text = "Saisie / Modification d'un bordereau"
        '
        'cmbModePaiement
        '
        Me.cmbModePaiement.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbModePaiement.DataBindings.Add(New System.Windows.Forms.Binding("SelectedValue", Me.dBindBordereau, "TypeBordereau", True))
        Me.cmbModePaiement.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbModePaiement.Location = New System.Drawing.Point(370, 33)
        Me.cmbModePaiement.Name = "cmbModePaiement"
        Me.cmbModePaiement.Size = New System.Drawing.Size(232, 18)
        Me.cmbModePaiement.TabIndex = 5
        Me.cmbModePaiement.Titre = "Mode"
        '
        'cmbTypeCotisation
        '
        Me.cmbTypeCotisation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbTypeCotisation.DataBindings.Add(New System.Windows.Forms.Binding("SelectedValue", Me.dBindBordereau, "CodeTypeCotisation", True))
        Me.cmbTypeCotisation.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbTypeCotisation.Location = New System.Drawing.Point(285, 57)
        Me.cmbTypeCotisation.Name = "cmbTypeCotisation"
        Me.cmbTypeCotisation.Size = New System.Drawing.Size(318, 18)
        Me.cmbTypeCotisation.TabIndex = 8
        Me.cmbTypeCotisation.Titre = "Cotisation"
        '
        'txtSommeTotale
        '
        Me.txtSommeTotale.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSommeTotale.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindBordereau, "MontantTotal", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged, Nothing, "C2"))
        Me.txtSommeTotale.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSommeTotale.LabelText = "Total TTC"
        Me.txtSommeTotale.Location = New System.Drawing.Point(228, 81)
        Me.txtSommeTotale.MaxLength = 32767
        Me.txtSommeTotale.Name = "txtSommeTotale"
        Me.txtSommeTotale.Size = New System.Drawing.Size(132, 19)
        Me.txtSommeTotale.TabIndex = 12
        Me.txtSommeTotale.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtSommeTotale.TextBackColor = System.Drawing.Color.Empty
        Me.txtSommeTotale.TextEnabled = False
        '
        'txtNbPaiements
        '
        Me.txtNbPaiements.ContentBackColor = System.Drawing.Color.Empty
        Me.txtNbPaiements.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindBordereau, "NombrePaiements", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.txtNbPaiements.ErrorContentBackColor = System.Drawing.Color.LightSalmon
        Me.txtNbPaiements.ErrorTextColor = System.Drawing.Color.Red
        Me.txtNbPaiements.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNbPaiements.LabelText = "Nb."
        Me.txtNbPaiements.Location = New System.Drawing.Point(149, 80)
        Me.txtNbPaiements.Margin = New System.Windows.Forms.Padding(0)
        Me.txtNbPaiements.MaximumValue = New Decimal(New Integer() {-1, -1, -1, 0})
        Me.txtNbPaiements.MinimumValue = New Decimal(New Integer() {-1, -1, -1, -2147483648})
        Me.txtNbPaiements.Name = "txtNbPaiements"
        Me.txtNbPaiements.Size = New System.Drawing.Size(73, 20)
        Me.txtNbPaiements.TabIndex = 11
        Me.txtNbPaiements.TextColor = System.Drawing.Color.Empty
        Me.txtNbPaiements.TextEnabled = False
        Me.txtNbPaiements.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'txtNumOrdre
        '
        Me.txtNumOrdre.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindBordereau, "LibelleNumeroOrdre", True))
        Me.txtNumOrdre.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNumOrdre.LabelText = "N°"
        Me.txtNumOrdre.Location = New System.Drawing.Point(3, 32)
        Me.txtNumOrdre.MaxLength = 32767
        Me.txtNumOrdre.Name = "txtNumOrdre"
        Me.txtNumOrdre.Size = New System.Drawing.Size(66, 19)
        Me.txtNumOrdre.TabIndex = 2
        Me.txtNumOrdre.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtNumOrdre.TextBackColor = System.Drawing.Color.Empty
        Me.txtNumOrdre.TextEnabled = False
        '
        'txtNbMaxPaiements
        '
        Me.txtNbMaxPaiements.ContentBackColor = System.Drawing.Color.Empty
        Me.txtNbMaxPaiements.ErrorContentBackColor = System.Drawing.Color.LightSalmon
        Me.txtNbMaxPaiements.ErrorTextColor = System.Drawing.Color.Red
        Me.txtNbMaxPaiements.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNbMaxPaiements.LabelText = "Nb. maximum de paiements"
        Me.txtNbMaxPaiements.Location = New System.Drawing.Point(149, 80)
        Me.txtNbMaxPaiements.Margin = New System.Windows.Forms.Padding(0)
        Me.txtNbMaxPaiements.MaximumValue = New Decimal(New Integer() {-1, -1, -1, 0})
        Me.txtNbMaxPaiements.MinimumValue = New Decimal(New Integer() {-1, -1, -1, -2147483648})
        Me.txtNbMaxPaiements.Name = "txtNbMaxPaiements"
        Me.txtNbMaxPaiements.Size = New System.Drawing.Size(204, 20)
        Me.txtNbMaxPaiements.TabIndex = 10
        Me.txtNbMaxPaiements.TextColor = System.Drawing.Color.Empty
        Me.txtNbMaxPaiements.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'txtDtEmission
        '
        Me.txtDtEmission.DataBindings.Add(New System.Windows.Forms.Binding("ValueNullable", Me.dBindBordereau, "DateEmission", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.txtDtEmission.DateEnabled = False
        Me.txtDtEmission.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDtEmission.LabelText = "émis le"
        Me.txtDtEmission.Location = New System.Drawing.Point(75, 32)
        Me.txtDtEmission.MaxDate = New Date(9998, 12, 31, 0, 0, 0, 0)
        Me.txtDtEmission.MinDate = New Date(1753, 1, 1, 0, 0, 0, 0)
        Me.txtDtEmission.Name = "txtDtEmission"
        Me.txtDtEmission.Size = New System.Drawing.Size(127, 18)
        Me.txtDtEmission.TabIndex = 3
        '
        'txtDtValidation
        '
        Me.txtDtValidation.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDtValidation.DataBindings.Add(New System.Windows.Forms.Binding("ValueNullable", Me.dBindBordereau, "DateValidation", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.txtDtValidation.DateEnabled = False
        Me.txtDtValidation.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDtValidation.LabelText = "Validé le"
        Me.txtDtValidation.Location = New System.Drawing.Point(366, 82)
        Me.txtDtValidation.MaxDate = New Date(9998, 12, 31, 0, 0, 0, 0)
        Me.txtDtValidation.MinDate = New Date(1753, 1, 1, 0, 0, 0, 0)
        Me.txtDtValidation.Name = "txtDtValidation"
        Me.txtDtValidation.Size = New System.Drawing.Size(132, 18)
        Me.txtDtValidation.TabIndex = 13
        '
        'cmbEspece
        '
        Me.cmbEspece.DataBindings.Add(New System.Windows.Forms.Binding("SelectedValue", Me.dBindBordereau, "CodeEspece", True, System.Windows.Forms.DataSourceUpdateMode.Never))
        Me.cmbEspece.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbEspece.Location = New System.Drawing.Point(133, 56)
        Me.cmbEspece.Name = "cmbEspece"
        Me.cmbEspece.Size = New System.Drawing.Size(146, 18)
        Me.cmbEspece.TabIndex = 7
        Me.cmbEspece.Titre = "Espèce"
        '
        'ctlAnneeComptable
        '
        Me.ctlAnneeComptable.DataBindings.Add(New System.Windows.Forms.Binding("Annee", Me.dBindBordereau, "AnneeComptable", True))
        Me.ctlAnneeComptable.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlAnneeComptable.ListeEnabled = False
        Me.ctlAnneeComptable.Location = New System.Drawing.Point(208, 33)
        Me.ctlAnneeComptable.Name = "ctlAnneeComptable"
        Me.ctlAnneeComptable.Size = New System.Drawing.Size(150, 18)
        Me.ctlAnneeComptable.TabIndex = 4
        Me.ctlAnneeComptable.Titre = "Exercice compta."
        '
        'ctlCampagne
        '
        Me.ctlCampagne.DataBindings.Add(New System.Windows.Forms.Binding("Annee", Me.dBindBordereau, "AnneeCampagne", True, System.Windows.Forms.DataSourceUpdateMode.Never))
        Me.ctlCampagne.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlCampagne.ListeEnabled = False
        Me.ctlCampagne.Location = New System.Drawing.Point(3, 56)
        Me.ctlCampagne.Name = "ctlCampagne"
        Me.ctlCampagne.Size = New System.Drawing.Size(119, 18)
        Me.ctlCampagne.TabIndex = 6
        Me.ctlCampagne.Titre = "Campagne"
        '
        'cmbModeTri
        '
        Me.cmbModeTri.DataBindings.Add(New System.Windows.Forms.Binding("SelectedValue", Me.dBindBordereau, "ModeTri", True))
        Me.cmbModeTri.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbModeTri.Location = New System.Drawing.Point(3, 80)
        Me.cmbModeTri.Name = "cmbModeTri"
        Me.cmbModeTri.Size = New System.Drawing.Size(140, 18)
        Me.cmbModeTri.TabIndex = 9
        Me.cmbModeTri.Titre = "Tri"
        '
        'Btn_ExporterMuse
        '
        Me.Btn_ExporterMuse.Location = New System.Drawing.Point(3, 111)
        Me.Btn_ExporterMuse.Name = "Btn_ExporterMuse"
        Me.Btn_ExporterMuse.Size = New System.Drawing.Size(213, 26)
        Me.Btn_ExporterMuse.TabIndex = 16
        Me.Btn_ExporterMuse.Values.Image = CType(resources.GetObject("Btn_ExporterMuse.Values.Image"), System.Drawing.Image)
        Me.Btn_ExporterMuse.Values.Text = "Transmettre le fichier à la compta"
        '
        'Btn_MajTitres
        '
        Me.Btn_MajTitres.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_MajTitres.Location = New System.Drawing.Point(396, 140)
        Me.Btn_MajTitres.Name = "Btn_MajTitres"
        Me.Btn_MajTitres.Size = New System.Drawing.Size(116, 26)
        Me.Btn_MajTitres.TabIndex = 23
        Me.Btn_MajTitres.Values.Image = CType(resources.GetObject("Btn_MajTitres.Values.Image"), System.Drawing.Image)
        Me.Btn_MajTitres.Values.Text = "Gestion des titres"
        '
        'Btn_ViewDetail
        '
        Me.Btn_ViewDetail.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Btn_ViewDetail.Location = New System.Drawing.Point(88, 140)
        Me.Btn_ViewDetail.Name = "Btn_ViewDetail"
        Me.Btn_ViewDetail.Size = New System.Drawing.Size(127, 26)
        Me.Btn_ViewDetail.TabIndex = 20
        Me.Btn_ViewDetail.Values.Image = CType(resources.GetObject("Btn_ViewDetail.Values.Image"), System.Drawing.Image)
        Me.Btn_ViewDetail.Values.Text = "Détail du bordereau"
        '
        'txtDtTransFichierCompta
        '
        Me.txtDtTransFichierCompta.DataBindings.Add(New System.Windows.Forms.Binding("ValueNullable", Me.dBindBordereau, "DateEnvoiFichierCompta", True))
        Me.txtDtTransFichierCompta.DateEnabled = False
        Me.txtDtTransFichierCompta.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDtTransFichierCompta.LabelText = "Fichier compta. transmis le"
        Me.txtDtTransFichierCompta.Location = New System.Drawing.Point(220, 115)
        Me.txtDtTransFichierCompta.MaxDate = New Date(9998, 12, 31, 0, 0, 0, 0)
        Me.txtDtTransFichierCompta.MinDate = New Date(1753, 1, 1, 0, 0, 0, 0)
        Me.txtDtTransFichierCompta.Name = "txtDtTransFichierCompta"
        Me.txtDtTransFichierCompta.Size = New System.Drawing.Size(228, 18)
        Me.txtDtTransFichierCompta.TabIndex = 17
        '
        'txtUserTransFichierCompta
        '
        Me.txtUserTransFichierCompta.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtUserTransFichierCompta.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindBordereau, "UserEnvoiFichierCompta", True))
        Me.txtUserTransFichierCompta.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUserTransFichierCompta.LabelText = "par"
        Me.txtUserTransFichierCompta.Location = New System.Drawing.Point(454, 115)
        Me.txtUserTransFichierCompta.MaxLength = 32767
        Me.txtUserTransFichierCompta.Name = "txtUserTransFichierCompta"
        Me.txtUserTransFichierCompta.Size = New System.Drawing.Size(148, 19)
        Me.txtUserTransFichierCompta.TabIndex = 18
        Me.txtUserTransFichierCompta.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtUserTransFichierCompta.TextBackColor = System.Drawing.Color.Empty
        Me.txtUserTransFichierCompta.TextEnabled = False
        '
        'txtNumRemise
        '
        Me.txtNumRemise.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindBordereau, "NumeroRemise", True))
        Me.txtNumRemise.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNumRemise.LabelText = "N° remise GDS"
        Me.txtNumRemise.Location = New System.Drawing.Point(3, 114)
        Me.txtNumRemise.MaxLength = 10
        Me.txtNumRemise.Name = "txtNumRemise"
        Me.txtNumRemise.Size = New System.Drawing.Size(199, 19)
        Me.txtNumRemise.TabIndex = 25
        Me.txtNumRemise.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtNumRemise.TextBackColor = System.Drawing.Color.Empty
        '
        'dBindBordereau
        '
        Me.dBindBordereau.DataSource = GetType(Lordaren.Facturation.Objets.Bordereau)
        '
        'CtlFactureMajBordereau
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.txtNumRemise)
        Me.Controls.Add(Me.txtUserTransFichierCompta)
        Me.Controls.Add(Me.txtDtTransFichierCompta)
        Me.Controls.Add(Me.Btn_Imprimer)
        Me.Controls.Add(Me.Btn_ExporterMuse)
        Me.Controls.Add(Me.Btn_MajTitres)
        Me.Controls.Add(Me.Btn_ViewDetail)
        Me.Controls.Add(Me.cmbModeTri)
        Me.Controls.Add(Me.ctlCampagne)
        Me.Controls.Add(Me.ctlAnneeComptable)
        Me.Controls.Add(Me.cmbEspece)
        Me.Controls.Add(Me.txtDtValidation)
        Me.Controls.Add(Me.txtDtEmission)
        Me.Controls.Add(Me.txtNumOrdre)
        Me.Controls.Add(Me.txtNbPaiements)
        Me.Controls.Add(Me.txtSommeTotale)
        Me.Controls.Add(Me.cmbTypeCotisation)
        Me.Controls.Add(Me.cmbModePaiement)
        Me.Controls.Add(Me.Lbl_Titre)
        Me.Controls.Add(Me.Btn_ConstituerBord)
        Me.Controls.Add(Me.Btn_OterValidationBord)
        Me.Controls.Add(Me.Btn_ValiderBord)
        Me.Controls.Add(Me.Lbl_IDBordereau)
        Me.Controls.Add(Me.Btn_NewBord)
        Me.Controls.Add(Me.Btn_EffacerBord)
        Me.Controls.Add(Me.Btn_SupprimerBord)
        Me.Controls.Add(Me.txtNbMaxPaiements)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MinimumSize = New System.Drawing.Size(609, 172)
        Me.Name = "CtlFactureMajBordereau"
        Me.Size = New System.Drawing.Size(609, 172)
        CType(Me.cmbModePaiement, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbTypeCotisation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtSommeTotale, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtNbPaiements, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtNumOrdre, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtNbMaxPaiements, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDtEmission, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDtValidation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbEspece, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ctlAnneeComptable, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ctlCampagne, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbModeTri, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDtTransFichierCompta, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtUserTransFichierCompta, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtNumRemise, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dBindBordereau, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace
