Imports System.ComponentModel
Imports Lordaren.Winforms.Krypton.Controls
Imports Lordaren.Facturation.Winforms.Krypton.Controls
Imports GallaTor.Winforms.Krypton.Controls
Imports ComponentFactory.Krypton.Toolkit

Namespace Facturation.Winforms.Krypton.Forms.GestionCotisation
  <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
  Partial Public NotInheritable Class GestBordereaux
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

    Protected Overrides Sub Dispose(disposing As Boolean)
      If disposing AndAlso components IsNot Nothing Then components.Dispose()
      MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As IContainer

    ' REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    ' Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    ' Ne la modifiez pas à l'aide de l'éditeur de code.
    <DebuggerStepThrough>
    Private Sub InitializeComponent()
      components = New System.ComponentModel.Container()
      Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GestBordereaux))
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
      Me.ctlAnnee = New GallaTor.Winforms.Krypton.Controls.AnneeSelector()
      Me.Btn_Fermer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
      Me.dGrid_Bordereaux = New GallaTor.Winforms.Krypton.Controls.DataGridView()
      Me.KryptonGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
      Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
      Me.KryptonGroup2 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
      Me.txtSommeTotale = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
      Me.txtNbBordereaux = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
      Me.txtNbPaiements = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
      Me.KryptonLabel2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
      Me.KryptonGroup3 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
      Me.ucMajBordereau = New Lordaren.Facturation.Winforms.Krypton.Controls.CtlFactureMajBordereau()
      Me.dBindBordereaux = New System.Windows.Forms.BindingSource(Me.components)
      Me.ctlOrganisme = New Lordaren.Winforms.Krypton.Controls.OrganismeSelector()
      Me.colLibNumOrdre = New System.Windows.Forms.DataGridViewTextBoxColumn()
      Me.colDateEmission = New System.Windows.Forms.DataGridViewTextBoxColumn()
      Me.colAnneeCampagne = New System.Windows.Forms.DataGridViewTextBoxColumn()
      Me.colLibTypeCotisation = New System.Windows.Forms.DataGridViewTextBoxColumn()
      Me.colLibTypeValidation = New System.Windows.Forms.DataGridViewTextBoxColumn()
      Me.colNumeroRemise = New System.Windows.Forms.DataGridViewTextBoxColumn()
      Me.colDtValidation = New System.Windows.Forms.DataGridViewTextBoxColumn()
      Me.colTotalTTC = New System.Windows.Forms.DataGridViewTextBoxColumn()
      Me.colNbPaiements = New System.Windows.Forms.DataGridViewTextBoxColumn()
      Me.colIconeEnvoiFichierCompta = New GallaTor.Winforms.Krypton.Controls.DataGridViewIconColumn()
      Me.colNombreTitresRenseignes = New System.Windows.Forms.DataGridViewTextBoxColumn()
      Me.colTitresCompletes = New GallaTor.Winforms.Krypton.Controls.DataGridViewIconColumn()
      CType(Me.ctlAnnee, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.dGrid_Bordereaux, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.KryptonGroup1.Panel.SuspendLayout()
      Me.KryptonGroup1.SuspendLayout()
      CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.KryptonGroup2.Panel.SuspendLayout()
      Me.KryptonGroup2.SuspendLayout()
      CType(Me.txtSommeTotale, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.txtNbBordereaux, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.txtNbPaiements, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.KryptonGroup3, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.KryptonGroup3.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.KryptonGroup3.Panel.SuspendLayout()
      Me.KryptonGroup3.SuspendLayout()
      CType(Me.ucMajBordereau, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.dBindBordereaux, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.ctlOrganisme, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.SuspendLayout()
      '
      'ctlAnnee
      '
      Me.ctlAnnee.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
      Me.ctlAnnee.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.ctlAnnee.Location = New System.Drawing.Point(340, 38)
      Me.ctlAnnee.Name = "ctlAnnee"
      Me.ctlAnnee.Size = New System.Drawing.Size(162, 18)
      Me.ctlAnnee.TabIndex = 11
      Me.ctlAnnee.Titre = "Exercice comptable"
      '
      'Btn_Fermer
      '
      Me.Btn_Fermer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.Btn_Fermer.Location = New System.Drawing.Point(853, 33)
      Me.Btn_Fermer.Name = "Btn_Fermer"
      Me.Btn_Fermer.Size = New System.Drawing.Size(70, 26)
      Me.Btn_Fermer.TabIndex = 5
      Me.Btn_Fermer.Values.Image = CType(resources.GetObject("Btn_Fermer.Values.Image"), System.Drawing.Image)
      Me.Btn_Fermer.Values.Text = "Fermer"
      '
      'dGrid_Bordereaux
      '
      Me.dGrid_Bordereaux.AllowUserToAddRows = False
      Me.dGrid_Bordereaux.AllowUserToDeleteRows = False
      Me.dGrid_Bordereaux.AllowUserToResizeRows = False
      DataGridViewCellStyle1.BackColor = System.Drawing.Color.White
      DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(198, Byte), Integer))
      DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.White
      Me.dGrid_Bordereaux.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
      Me.dGrid_Bordereaux.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.dGrid_Bordereaux.AutoGenerateColumns = False
      Me.dGrid_Bordereaux.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
      Me.dGrid_Bordereaux.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colLibNumOrdre, Me.colDateEmission, Me.colAnneeCampagne, Me.colLibTypeCotisation, Me.colLibTypeValidation, Me.colNumeroRemise, Me.colDtValidation, Me.colTotalTTC, Me.colNbPaiements, Me.colIconeEnvoiFichierCompta, Me.colNombreTitresRenseignes, Me.colTitresCompletes})
      Me.dGrid_Bordereaux.DataSource = Me.dBindBordereaux
      Me.dGrid_Bordereaux.DisableContextMenu = False
      Me.dGrid_Bordereaux.DisableTopLeftMenu = False
      Me.dGrid_Bordereaux.Location = New System.Drawing.Point(3, 33)
      Me.dGrid_Bordereaux.MultiSelect = False
      Me.dGrid_Bordereaux.Name = "dGrid_Bordereaux"
      Me.dGrid_Bordereaux.ReadOnly = True
      Me.dGrid_Bordereaux.RowHeadersWidth = 20
      Me.dGrid_Bordereaux.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
      Me.dGrid_Bordereaux.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
      Me.dGrid_Bordereaux.Size = New System.Drawing.Size(920, 179)
      Me.dGrid_Bordereaux.TabIndex = 0
      '
      'KryptonGroup1
      '
      Me.KryptonGroup1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.KryptonGroup1.Location = New System.Drawing.Point(4, 6)
      Me.KryptonGroup1.Name = "KryptonGroup1"
      '
      'KryptonGroup1.Panel
      '
      Me.KryptonGroup1.Panel.Controls.Add(Me.KryptonLabel1)
      Me.KryptonGroup1.Panel.Controls.Add(Me.ctlAnnee)
      Me.KryptonGroup1.Panel.Controls.Add(Me.Btn_Fermer)
      Me.KryptonGroup1.Panel.Controls.Add(Me.ctlOrganisme)
      Me.KryptonGroup1.Size = New System.Drawing.Size(935, 70)
      Me.KryptonGroup1.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
      Me.KryptonGroup1.StateCommon.Border.Rounding = 7
      Me.KryptonGroup1.TabIndex = 5
      '
      'KryptonLabel1
      '
      Me.KryptonLabel1.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
      Me.KryptonLabel1.Location = New System.Drawing.Point(3, 3)
      Me.KryptonLabel1.Name = "KryptonLabel1"
      Me.KryptonLabel1.Size = New System.Drawing.Size(187, 24)
      Me.KryptonLabel1.TabIndex = 12
      Me.KryptonLabel1.Values.Text = "Paramètres généraux"
      '
      'KryptonGroup2
      '
      Me.KryptonGroup2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.KryptonGroup2.Location = New System.Drawing.Point(4, 82)
      Me.KryptonGroup2.Name = "KryptonGroup2"
      '
      'KryptonGroup2.Panel
      '
      Me.KryptonGroup2.Panel.Controls.Add(Me.txtSommeTotale)
      Me.KryptonGroup2.Panel.Controls.Add(Me.txtNbBordereaux)
      Me.KryptonGroup2.Panel.Controls.Add(Me.txtNbPaiements)
      Me.KryptonGroup2.Panel.Controls.Add(Me.KryptonLabel2)
      Me.KryptonGroup2.Panel.Controls.Add(Me.dGrid_Bordereaux)
      Me.KryptonGroup2.Size = New System.Drawing.Size(935, 247)
      Me.KryptonGroup2.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
      Me.KryptonGroup2.StateCommon.Border.Rounding = 7
      Me.KryptonGroup2.TabIndex = 6
      '
      'txtSommeTotale
      '
      Me.txtSommeTotale.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.txtSommeTotale.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
      Me.txtSommeTotale.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.txtSommeTotale.LabelText = "Somme totale"
      Me.txtSommeTotale.Location = New System.Drawing.Point(537, 216)
      Me.txtSommeTotale.MaxLength = 32767
      Me.txtSommeTotale.Name = "txtSommeTotale"
      Me.txtSommeTotale.Size = New System.Drawing.Size(194, 19)
      Me.txtSommeTotale.TabIndex = 17
      Me.txtSommeTotale.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
      Me.txtSommeTotale.TextBackColor = System.Drawing.Color.Empty
      Me.txtSommeTotale.TextEnabled = False
      '
      'txtNbBordereaux
      '
      Me.txtNbBordereaux.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.txtNbBordereaux.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
      Me.txtNbBordereaux.ContentBackColor = System.Drawing.Color.Empty
      Me.txtNbBordereaux.ErrorContentBackColor = System.Drawing.Color.LightSalmon
      Me.txtNbBordereaux.ErrorTextColor = System.Drawing.Color.Red
      Me.txtNbBordereaux.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.txtNbBordereaux.LabelText = "Nb de bordereaux"
      Me.txtNbBordereaux.Location = New System.Drawing.Point(381, 216)
      Me.txtNbBordereaux.Margin = New System.Windows.Forms.Padding(0)
      Me.txtNbBordereaux.MaximumValue = New Decimal(New Integer() {-1, -1, -1, 0})
      Me.txtNbBordereaux.MinimumValue = New Decimal(New Integer() {-1, -1, -1, -2147483648})
      Me.txtNbBordereaux.Name = "txtNbBordereaux"
      Me.txtNbBordereaux.Size = New System.Drawing.Size(150, 20)
      Me.txtNbBordereaux.TabIndex = 13
      Me.txtNbBordereaux.TextColor = System.Drawing.Color.Empty
      Me.txtNbBordereaux.TextEnabled = False
      Me.txtNbBordereaux.Value = New Decimal(New Integer() {0, 0, 0, 0})
      '
      'txtNbPaiements
      '
      Me.txtNbPaiements.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.txtNbPaiements.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
      Me.txtNbPaiements.ContentBackColor = System.Drawing.Color.Empty
      Me.txtNbPaiements.ErrorContentBackColor = System.Drawing.Color.LightSalmon
      Me.txtNbPaiements.ErrorTextColor = System.Drawing.Color.Red
      Me.txtNbPaiements.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.txtNbPaiements.LabelText = "Nb total de paiements"
      Me.txtNbPaiements.Location = New System.Drawing.Point(737, 216)
      Me.txtNbPaiements.Margin = New System.Windows.Forms.Padding(0)
      Me.txtNbPaiements.MaximumValue = New Decimal(New Integer() {-1, -1, -1, 0})
      Me.txtNbPaiements.MinimumValue = New Decimal(New Integer() {-1, -1, -1, -2147483648})
      Me.txtNbPaiements.Name = "txtNbPaiements"
      Me.txtNbPaiements.Size = New System.Drawing.Size(183, 20)
      Me.txtNbPaiements.TabIndex = 14
      Me.txtNbPaiements.TextColor = System.Drawing.Color.Empty
      Me.txtNbPaiements.TextEnabled = False
      Me.txtNbPaiements.Value = New Decimal(New Integer() {0, 0, 0, 0})
      '
      'KryptonLabel2
      '
      Me.KryptonLabel2.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
      Me.KryptonLabel2.Location = New System.Drawing.Point(3, 3)
      Me.KryptonLabel2.Name = "KryptonLabel2"
      Me.KryptonLabel2.Size = New System.Drawing.Size(182, 24)
      Me.KryptonLabel2.TabIndex = 0
      Me.KryptonLabel2.Values.Text = "Liste des bordereaux"
      '
      'KryptonGroup3
      '
      Me.KryptonGroup3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.KryptonGroup3.Location = New System.Drawing.Point(4, 335)
      Me.KryptonGroup3.Name = "KryptonGroup3"
      '
      'KryptonGroup3.Panel
      '
      Me.KryptonGroup3.Panel.Controls.Add(Me.ucMajBordereau)
      Me.KryptonGroup3.Size = New System.Drawing.Size(935, 177)
      Me.KryptonGroup3.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
      Me.KryptonGroup3.StateCommon.Border.Rounding = 7
      Me.KryptonGroup3.TabIndex = 7
      '
      'ucMajBordereau
      '
      Me.ucMajBordereau.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
      Me.ucMajBordereau.CodeAnneeComptable = ""
      Me.ucMajBordereau.CodeOrganisme = ""
      Me.ucMajBordereau.Dock = System.Windows.Forms.DockStyle.Fill
      Me.ucMajBordereau.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.ucMajBordereau.Location = New System.Drawing.Point(0, 0)
      Me.ucMajBordereau.MinimumSize = New System.Drawing.Size(609, 172)
      Me.ucMajBordereau.Name = "ucMajBordereau"
      Me.ucMajBordereau.Size = New System.Drawing.Size(929, 172)
      Me.ucMajBordereau.TabIndex = 0
      '
      'dBindBordereaux
      '
      Me.dBindBordereaux.DataSource = GetType(Lordaren.Facturation.Objets.Bordereau)
      '
      'ctlOrganisme
      '
      Me.ctlOrganisme.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
      Me.ctlOrganisme.Comptabilite = Nothing
      Me.ctlOrganisme.DisplayMode = Lordaren.Winforms.Krypton.Controls.CtlOrganismeDisplayMode.LibelleCourt
      Me.ctlOrganisme.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.ctlOrganisme.LoadMode = Lordaren.Winforms.Krypton.Controls.CtlOrganismeLoadMode.UtiliserContexteSecurite
      Me.ctlOrganisme.Location = New System.Drawing.Point(3, 38)
      Me.ctlOrganisme.Name = "ctlOrganisme"
      Me.ctlOrganisme.Organisme = Nothing
      Me.ctlOrganisme.Size = New System.Drawing.Size(331, 18)
      Me.ctlOrganisme.TabIndex = 10
      '
      'colLibNumOrdre
      '
      Me.colLibNumOrdre.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
      Me.colLibNumOrdre.DataPropertyName = "LibelleNumeroOrdre"
      DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
      Me.colLibNumOrdre.DefaultCellStyle = DataGridViewCellStyle2
      Me.colLibNumOrdre.FillWeight = 3.924134!
      Me.colLibNumOrdre.HeaderText = "N° ordre"
      Me.colLibNumOrdre.Name = "colLibNumOrdre"
      Me.colLibNumOrdre.ReadOnly = True
      Me.colLibNumOrdre.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
      Me.colLibNumOrdre.ToolTipText = "N° d'ordre du bordereau"
      Me.colLibNumOrdre.Width = 75
      '
      'colDateEmission
      '
      Me.colDateEmission.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
      Me.colDateEmission.DataPropertyName = "DateEmission"
      DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
      Me.colDateEmission.DefaultCellStyle = DataGridViewCellStyle3
      Me.colDateEmission.HeaderText = "Dt. Emis."
      Me.colDateEmission.Name = "colDateEmission"
      Me.colDateEmission.ReadOnly = True
      Me.colDateEmission.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
      Me.colDateEmission.ToolTipText = "Date d'émission du bordereau"
      Me.colDateEmission.Width = 78
      '
      'colAnneeCampagne
      '
      Me.colAnneeCampagne.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
      Me.colAnneeCampagne.DataPropertyName = "AnneeCampagne"
      DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
      Me.colAnneeCampagne.DefaultCellStyle = DataGridViewCellStyle4
      Me.colAnneeCampagne.HeaderText = "Camp."
      Me.colAnneeCampagne.Name = "colAnneeCampagne"
      Me.colAnneeCampagne.ReadOnly = True
      Me.colAnneeCampagne.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
      Me.colAnneeCampagne.ToolTipText = "Campagne"
      Me.colAnneeCampagne.Width = 66
      '
      'colLibTypeCotisation
      '
      Me.colLibTypeCotisation.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
      Me.colLibTypeCotisation.DataPropertyName = "LibelleTypeCotisation"
      Me.colLibTypeCotisation.FillWeight = 9.780551!
      Me.colLibTypeCotisation.HeaderText = "Type cotisation"
      Me.colLibTypeCotisation.Name = "colLibTypeCotisation"
      Me.colLibTypeCotisation.ReadOnly = True
      Me.colLibTypeCotisation.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
      '
      'colLibTypeValidation
      '
      Me.colLibTypeValidation.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
      Me.colLibTypeValidation.DataPropertyName = "LibelleTypeBordereau"
      DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
      Me.colLibTypeValidation.DefaultCellStyle = DataGridViewCellStyle5
      Me.colLibTypeValidation.FillWeight = 13.05893!
      Me.colLibTypeValidation.HeaderText = "Mode de paiement"
      Me.colLibTypeValidation.Name = "colLibTypeValidation"
      Me.colLibTypeValidation.ReadOnly = True
      Me.colLibTypeValidation.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
      Me.colLibTypeValidation.Width = 124
      '
      'colNumeroRemise
      '
      Me.colNumeroRemise.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
      Me.colNumeroRemise.DataPropertyName = "NumeroRemise"
      DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
      Me.colNumeroRemise.DefaultCellStyle = DataGridViewCellStyle6
      Me.colNumeroRemise.HeaderText = "N° Remise"
      Me.colNumeroRemise.Name = "colNumeroRemise"
      Me.colNumeroRemise.ReadOnly = True
      Me.colNumeroRemise.Width = 80
      '
      'colDtValidation
      '
      Me.colDtValidation.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
      Me.colDtValidation.DataPropertyName = "DateValidation"
      DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
      DataGridViewCellStyle7.NullValue = Nothing
      Me.colDtValidation.DefaultCellStyle = DataGridViewCellStyle7
      Me.colDtValidation.FillWeight = 21.90626!
      Me.colDtValidation.HeaderText = "Dt. validat."
      Me.colDtValidation.Name = "colDtValidation"
      Me.colDtValidation.ReadOnly = True
      Me.colDtValidation.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
      Me.colDtValidation.ToolTipText = "Date de validation du bordereau"
      Me.colDtValidation.Width = 87
      '
      'colTotalTTC
      '
      Me.colTotalTTC.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
      Me.colTotalTTC.DataPropertyName = "MontantTotal"
      DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
      DataGridViewCellStyle8.Format = "C2"
      Me.colTotalTTC.DefaultCellStyle = DataGridViewCellStyle8
      Me.colTotalTTC.FillWeight = 36.80786!
      Me.colTotalTTC.HeaderText = "Total TTC"
      Me.colTotalTTC.Name = "colTotalTTC"
      Me.colTotalTTC.ReadOnly = True
      Me.colTotalTTC.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
      Me.colTotalTTC.Width = 84
      '
      'colNbPaiements
      '
      Me.colNbPaiements.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
      Me.colNbPaiements.DataPropertyName = "NombrePaiements"
      DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
      Me.colNbPaiements.DefaultCellStyle = DataGridViewCellStyle9
      Me.colNbPaiements.FillWeight = 39.66522!
      Me.colNbPaiements.HeaderText = "Nb. "
      Me.colNbPaiements.Name = "colNbPaiements"
      Me.colNbPaiements.ReadOnly = True
      Me.colNbPaiements.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
      Me.colNbPaiements.Width = 53
      '
      'colIconeEnvoiFichierCompta
      '
      Me.colIconeEnvoiFichierCompta.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
      Me.colIconeEnvoiFichierCompta.DataPropertyName = "IconeEnvoiFichierCompta"
      DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
      DataGridViewCellStyle10.NullValue = "(Icône)"
      Me.colIconeEnvoiFichierCompta.DefaultCellStyle = DataGridViewCellStyle10
      Me.colIconeEnvoiFichierCompta.FillWeight = 87.13799!
      Me.colIconeEnvoiFichierCompta.HeaderText = "Tr. compta."
      Me.colIconeEnvoiFichierCompta.Name = "colIconeEnvoiFichierCompta"
      Me.colIconeEnvoiFichierCompta.ReadOnly = True
      Me.colIconeEnvoiFichierCompta.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
      Me.colIconeEnvoiFichierCompta.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
      Me.colIconeEnvoiFichierCompta.ToolTipText = "Bordereau transmis à la comptabilité"
      Me.colIconeEnvoiFichierCompta.Width = 90
      '
      'colNombreTitresRenseignes
      '
      Me.colNombreTitresRenseignes.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
      Me.colNombreTitresRenseignes.DataPropertyName = "NombreTitresRenseignes"
      DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
      Me.colNombreTitresRenseignes.DefaultCellStyle = DataGridViewCellStyle11
      Me.colNombreTitresRenseignes.FillWeight = 146.6521!
      Me.colNombreTitresRenseignes.HeaderText = "Nb. Titres"
      Me.colNombreTitresRenseignes.Name = "colNombreTitresRenseignes"
      Me.colNombreTitresRenseignes.ReadOnly = True
      Me.colNombreTitresRenseignes.Width = 82
      '
      'colTitresCompletes
      '
      Me.colTitresCompletes.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
      Me.colTitresCompletes.DataPropertyName = "IconeTitresCompletes"
      DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
      DataGridViewCellStyle12.NullValue = CType(resources.GetObject("DataGridViewCellStyle12.NullValue"), Object)
      Me.colTitresCompletes.DefaultCellStyle = DataGridViewCellStyle12
      Me.colTitresCompletes.FillWeight = 2.197766!
      Me.colTitresCompletes.HeaderText = "Titres OK"
      Me.colTitresCompletes.Name = "colTitresCompletes"
      Me.colTitresCompletes.ReadOnly = True
      Me.colTitresCompletes.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
      Me.colTitresCompletes.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
      Me.colTitresCompletes.ToolTipText = "Tous les titres ont été saisis"
      Me.colTitresCompletes.Width = 80
      '
      'GestBordereaux
      '
      Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
      Me.ClientSize = New System.Drawing.Size(939, 537)
      Me.Controls.Add(Me.KryptonGroup3)
      Me.Controls.Add(Me.KryptonGroup2)
      Me.Controls.Add(Me.KryptonGroup1)
      Me.Cursor = System.Windows.Forms.Cursors.Default
      Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
      Me.MinimumSize = New System.Drawing.Size(630, 571)
      Me.Name = "GestBordereaux"
      Me.ShowStatusStrip = True
      Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
      Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
      Me.Text = "Facturation - Gestion des bordereaux"
      Me.Controls.SetChildIndex(Me.KryptonGroup1, 0)
      Me.Controls.SetChildIndex(Me.KryptonGroup2, 0)
      Me.Controls.SetChildIndex(Me.KryptonGroup3, 0)
      CType(Me.ctlAnnee, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.dGrid_Bordereaux, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).EndInit()
      Me.KryptonGroup1.Panel.ResumeLayout(False)
      Me.KryptonGroup1.Panel.PerformLayout()
      CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).EndInit()
      Me.KryptonGroup1.ResumeLayout(False)
      CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).EndInit()
      Me.KryptonGroup2.Panel.ResumeLayout(False)
      Me.KryptonGroup2.Panel.PerformLayout()
      CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).EndInit()
      Me.KryptonGroup2.ResumeLayout(False)
      CType(Me.txtSommeTotale, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.txtNbBordereaux, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.txtNbPaiements, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.KryptonGroup3.Panel, System.ComponentModel.ISupportInitialize).EndInit()
      Me.KryptonGroup3.Panel.ResumeLayout(False)
      CType(Me.KryptonGroup3, System.ComponentModel.ISupportInitialize).EndInit()
      Me.KryptonGroup3.ResumeLayout(False)
      CType(Me.ucMajBordereau, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.dBindBordereaux, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.ctlOrganisme, System.ComponentModel.ISupportInitialize).EndInit()
      Me.ResumeLayout(False)
      Me.PerformLayout()

    End Sub

    Private WithEvents Btn_Fermer As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents dGrid_Bordereaux As GallaTor.Winforms.Krypton.Controls.DataGridView
    Private WithEvents Col_DtEmission As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents ctlOrganisme As OrganismeSelector
    Private WithEvents ctlAnnee As AnneeSelector
    Private WithEvents KryptonGroup1 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonGroup2 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents KryptonLabel2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonGroup3 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents ucMajBordereau As CtlFactureMajBordereau
    Private WithEvents dBindBordereaux As System.Windows.Forms.BindingSource
    Private WithEvents txtNbBordereaux As LabeledDecimalTextBox
    Private WithEvents txtNbPaiements As LabeledDecimalTextBox
    Private WithEvents txtSommeTotale As LabeledTextBox
    Friend WithEvents colLibNumOrdre As DataGridViewTextBoxColumn
    Friend WithEvents colDateEmission As DataGridViewTextBoxColumn
    Friend WithEvents colAnneeCampagne As DataGridViewTextBoxColumn
    Friend WithEvents colLibTypeCotisation As DataGridViewTextBoxColumn
    Friend WithEvents colLibTypeValidation As DataGridViewTextBoxColumn
    Friend WithEvents colNumeroRemise As DataGridViewTextBoxColumn
    Friend WithEvents colDtValidation As DataGridViewTextBoxColumn
    Friend WithEvents colTotalTTC As DataGridViewTextBoxColumn
    Friend WithEvents colNbPaiements As DataGridViewTextBoxColumn
    Friend WithEvents colIconeEnvoiFichierCompta As DataGridViewIconColumn
    Friend WithEvents colNombreTitresRenseignes As DataGridViewTextBoxColumn
    Friend WithEvents colTitresCompletes As DataGridViewIconColumn
  End Class
End Namespace
