Namespace Forms.CompteTiers
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FactTiers
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

    'Form overrides dispose to clean up the component list.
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
      Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FactTiers))
      Me.Tbl_EtatCompte = New System.Windows.Forms.TableLayoutPanel()
      Me.Lbl_Tbl_Row_Att_Somme = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
      Me.dBindEtatCompte = New System.Windows.Forms.BindingSource(Me.components)
      Me.Lbl_Tbl_Col_NbFact = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
      Me.Lbl_Tbl_Col_Somme = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
      Me.Lbl_Tbl_Row_Attente = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
      Me.Lbl_Tbl_Row_Att_NbFact = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
      Me.Lbl_Tbl_Row_Paye_Somme = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
      Me.Lbl_Tbl_Row_Paye = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
      Me.Lbl_Tbl_Row_Impaye = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
      Me.Lbl_Tbl_Row_Annule = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
      Me.Lbl_Tbl_Row_Paye_NbFact = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
      Me.Lbl_Tbl_Row_Impaye_NbFact = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
      Me.Lbl_Tbl_Row_Impaye_Somme = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
      Me.Lbl_Tbl_Row_Annule_Somme = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
      Me.Lbl_Tbl_Row_Annule_NbFact = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
      Me.lblCoordCheptelSelect = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
      Me.dBindTiers = New System.Windows.Forms.BindingSource(Me.components)
      Me.dGrid_Factures = New GallaTor.Winforms.Krypton.Controls.DataGridView()
      Me.Col_LibOrganismeNomCourt = New System.Windows.Forms.DataGridViewTextBoxColumn()
      Me.Col_TypeFacture = New System.Windows.Forms.DataGridViewTextBoxColumn()
      Me.Col_NumOrdre = New System.Windows.Forms.DataGridViewTextBoxColumn()
      Me.Col_Annee = New System.Windows.Forms.DataGridViewTextBoxColumn()
      Me.Col_LibTypePrestation = New System.Windows.Forms.DataGridViewTextBoxColumn()
      Me.Col_LibStatutCourt = New System.Windows.Forms.DataGridViewTextBoxColumn()
      Me.Col_TotalTTC = New System.Windows.Forms.DataGridViewTextBoxColumn()
      Me.Col_TotalPaye = New System.Windows.Forms.DataGridViewTextBoxColumn()
      Me.Col_ResteAPayer = New System.Windows.Forms.DataGridViewTextBoxColumn()
      Me.Col_Annule = New System.Windows.Forms.DataGridViewCheckBoxColumn()
      Me.Col_NumTitre = New System.Windows.Forms.DataGridViewTextBoxColumn()
      Me.Col_DtTitre = New System.Windows.Forms.DataGridViewTextBoxColumn()
      Me.col_LibelleAnneeMoisCL = New System.Windows.Forms.DataGridViewTextBoxColumn()
      Me.dBindFactures = New System.Windows.Forms.BindingSource(Me.components)
      Me.Annee = New System.Windows.Forms.DataGridViewTextBoxColumn()
      Me.Type = New System.Windows.Forms.DataGridViewTextBoxColumn()
      Me.Montant = New System.Windows.Forms.DataGridViewTextBoxColumn()
      Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
      Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
      Me.grpInfoTiers = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
      Me.lblCheptelFlague = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
      Me.PictureBox1 = New System.Windows.Forms.PictureBox()
      Me.grpCoordTiers = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
      Me.lblCodeBellemex = New ComponentFactory.Krypton.Toolkit.KryptonLinkLabel()
      Me.lblNumTiers = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
      Me.Lbl_TitSelectTiers = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
      Me.ctlFindTiers = New Lordaren.Facturation.Winforms.Krypton.Controls.CtlFindFactTiers()
      Me.grpListeFactures = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
      Me.grpMajEtatRestes = New GallaTor.Winforms.Krypton.Controls.GroupBoxPanel()
      Me.txtDtDernMajRestes = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
      Me.txtUserMajRestes = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
      Me.Lbl_TitListeFactures = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
      Me.Btn_Fermer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
      Me.grpEtatCompte = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
      Me.ctlOrganisme = New Lordaren.Winforms.Krypton.Controls.OrganismeSelector()
      Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
      Me.btnPrintListeFactImpaye = New ComponentFactory.Krypton.Toolkit.KryptonButton()
      Me.btnPrintListeFactImpayeFlagPasseports = New ComponentFactory.Krypton.Toolkit.KryptonButton()
      Me.btnLinkCdeBellemex = New ComponentFactory.Krypton.Toolkit.KryptonButton()
      Me.Tbl_EtatCompte.SuspendLayout()
      CType(Me.dBindEtatCompte, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.dBindTiers, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.dGrid_Factures, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.dBindFactures, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.grpInfoTiers, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.grpInfoTiers.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.grpInfoTiers.Panel.SuspendLayout()
      Me.grpInfoTiers.SuspendLayout()
      CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.grpCoordTiers, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.grpCoordTiers.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.grpCoordTiers.Panel.SuspendLayout()
      Me.grpCoordTiers.SuspendLayout()
      CType(Me.ctlFindTiers, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.grpListeFactures, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.grpListeFactures.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.grpListeFactures.Panel.SuspendLayout()
      Me.grpListeFactures.SuspendLayout()
      CType(Me.grpMajEtatRestes, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(CType(Me.grpMajEtatRestes, ComponentFactory.Krypton.Toolkit.KryptonGroupBox).Panel, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.grpMajEtatRestes, ComponentFactory.Krypton.Toolkit.KryptonGroupBox).Panel.SuspendLayout()
      Me.grpMajEtatRestes.SuspendLayout()
      CType(Me.txtDtDernMajRestes, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.txtUserMajRestes, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.grpEtatCompte, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.grpEtatCompte.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.grpEtatCompte.Panel.SuspendLayout()
      Me.grpEtatCompte.SuspendLayout()
      CType(Me.ctlOrganisme, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.SuspendLayout()
      '
      'Tbl_EtatCompte
      '
      Me.Tbl_EtatCompte.BackColor = System.Drawing.Color.Transparent
      Me.Tbl_EtatCompte.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.[Single]
      Me.Tbl_EtatCompte.ColumnCount = 3
      Me.Tbl_EtatCompte.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
      Me.Tbl_EtatCompte.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 43.0!))
      Me.Tbl_EtatCompte.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 57.0!))
      Me.Tbl_EtatCompte.Controls.Add(Me.Lbl_Tbl_Row_Att_Somme, 2, 1)
      Me.Tbl_EtatCompte.Controls.Add(Me.Lbl_Tbl_Col_NbFact, 1, 0)
      Me.Tbl_EtatCompte.Controls.Add(Me.Lbl_Tbl_Col_Somme, 2, 0)
      Me.Tbl_EtatCompte.Controls.Add(Me.Lbl_Tbl_Row_Attente, 0, 1)
      Me.Tbl_EtatCompte.Controls.Add(Me.Lbl_Tbl_Row_Att_NbFact, 1, 1)
      Me.Tbl_EtatCompte.Controls.Add(Me.Lbl_Tbl_Row_Paye_Somme, 2, 2)
      Me.Tbl_EtatCompte.Controls.Add(Me.Lbl_Tbl_Row_Paye, 0, 2)
      Me.Tbl_EtatCompte.Controls.Add(Me.Lbl_Tbl_Row_Impaye, 0, 3)
      Me.Tbl_EtatCompte.Controls.Add(Me.Lbl_Tbl_Row_Annule, 0, 4)
      Me.Tbl_EtatCompte.Controls.Add(Me.Lbl_Tbl_Row_Paye_NbFact, 1, 2)
      Me.Tbl_EtatCompte.Controls.Add(Me.Lbl_Tbl_Row_Impaye_NbFact, 1, 3)
      Me.Tbl_EtatCompte.Controls.Add(Me.Lbl_Tbl_Row_Impaye_Somme, 2, 3)
      Me.Tbl_EtatCompte.Controls.Add(Me.Lbl_Tbl_Row_Annule_Somme, 2, 4)
      Me.Tbl_EtatCompte.Controls.Add(Me.Lbl_Tbl_Row_Annule_NbFact, 1, 4)
      Me.Tbl_EtatCompte.Location = New System.Drawing.Point(5, 47)
      Me.Tbl_EtatCompte.Name = "Tbl_EtatCompte"
      Me.Tbl_EtatCompte.RowCount = 5
      Me.Tbl_EtatCompte.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
      Me.Tbl_EtatCompte.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
      Me.Tbl_EtatCompte.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
      Me.Tbl_EtatCompte.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
      Me.Tbl_EtatCompte.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
      Me.Tbl_EtatCompte.Size = New System.Drawing.Size(186, 102)
      Me.Tbl_EtatCompte.TabIndex = 2
      '
      'Lbl_Tbl_Row_Att_Somme
      '
      Me.Lbl_Tbl_Row_Att_Somme.BackColor = System.Drawing.Color.Gainsboro
      Me.Lbl_Tbl_Row_Att_Somme.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindEtatCompte, "SommeAttente", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged, Nothing, "C2"))
      Me.Lbl_Tbl_Row_Att_Somme.Dock = System.Windows.Forms.DockStyle.Fill
      Me.Lbl_Tbl_Row_Att_Somme.Location = New System.Drawing.Point(109, 21)
      Me.Lbl_Tbl_Row_Att_Somme.Margin = New System.Windows.Forms.Padding(0)
      Me.Lbl_Tbl_Row_Att_Somme.Name = "Lbl_Tbl_Row_Att_Somme"
      Me.Lbl_Tbl_Row_Att_Somme.Size = New System.Drawing.Size(76, 19)
      Me.Lbl_Tbl_Row_Att_Somme.StateCommon.ShortText.Color1 = System.Drawing.Color.Gray
      Me.Lbl_Tbl_Row_Att_Somme.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
      Me.Lbl_Tbl_Row_Att_Somme.StateCommon.ShortText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
      Me.Lbl_Tbl_Row_Att_Somme.TabIndex = 6
      Me.Lbl_Tbl_Row_Att_Somme.Values.Text = "9 999,99 €"
      '
      'dBindEtatCompte
      '
      Me.dBindEtatCompte.DataSource = GetType(Lordaren.Facturation.Objets.EtatCompteEleveur)
      '
      'Lbl_Tbl_Col_NbFact
      '
      Me.Lbl_Tbl_Col_NbFact.BackColor = System.Drawing.Color.Silver
      Me.Lbl_Tbl_Col_NbFact.Dock = System.Windows.Forms.DockStyle.Fill
      Me.Lbl_Tbl_Col_NbFact.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.Lbl_Tbl_Col_NbFact.Location = New System.Drawing.Point(52, 1)
      Me.Lbl_Tbl_Col_NbFact.Margin = New System.Windows.Forms.Padding(0)
      Me.Lbl_Tbl_Col_NbFact.Name = "Lbl_Tbl_Col_NbFact"
      Me.Lbl_Tbl_Col_NbFact.Size = New System.Drawing.Size(56, 19)
      Me.Lbl_Tbl_Col_NbFact.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
      Me.Lbl_Tbl_Col_NbFact.StateCommon.ShortText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
      Me.Lbl_Tbl_Col_NbFact.TabIndex = 0
      Me.Lbl_Tbl_Col_NbFact.Values.Text = "Nb. Fac."
      '
      'Lbl_Tbl_Col_Somme
      '
      Me.Lbl_Tbl_Col_Somme.BackColor = System.Drawing.Color.Silver
      Me.Lbl_Tbl_Col_Somme.Dock = System.Windows.Forms.DockStyle.Fill
      Me.Lbl_Tbl_Col_Somme.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.Lbl_Tbl_Col_Somme.Location = New System.Drawing.Point(109, 1)
      Me.Lbl_Tbl_Col_Somme.Margin = New System.Windows.Forms.Padding(0)
      Me.Lbl_Tbl_Col_Somme.Name = "Lbl_Tbl_Col_Somme"
      Me.Lbl_Tbl_Col_Somme.Size = New System.Drawing.Size(76, 19)
      Me.Lbl_Tbl_Col_Somme.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
      Me.Lbl_Tbl_Col_Somme.StateCommon.ShortText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
      Me.Lbl_Tbl_Col_Somme.TabIndex = 1
      Me.Lbl_Tbl_Col_Somme.Values.Text = "Somme"
      '
      'Lbl_Tbl_Row_Attente
      '
      Me.Lbl_Tbl_Row_Attente.BackColor = System.Drawing.Color.Silver
      Me.Lbl_Tbl_Row_Attente.Dock = System.Windows.Forms.DockStyle.Fill
      Me.Lbl_Tbl_Row_Attente.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.Lbl_Tbl_Row_Attente.Location = New System.Drawing.Point(1, 21)
      Me.Lbl_Tbl_Row_Attente.Margin = New System.Windows.Forms.Padding(0)
      Me.Lbl_Tbl_Row_Attente.Name = "Lbl_Tbl_Row_Attente"
      Me.Lbl_Tbl_Row_Attente.Size = New System.Drawing.Size(50, 19)
      Me.Lbl_Tbl_Row_Attente.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
      Me.Lbl_Tbl_Row_Attente.StateCommon.ShortText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
      Me.Lbl_Tbl_Row_Attente.TabIndex = 4
      Me.Lbl_Tbl_Row_Attente.Values.Text = "Att."
      '
      'Lbl_Tbl_Row_Att_NbFact
      '
      Me.Lbl_Tbl_Row_Att_NbFact.BackColor = System.Drawing.Color.Gainsboro
      Me.Lbl_Tbl_Row_Att_NbFact.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindEtatCompte, "NombreFactureAttente", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
      Me.Lbl_Tbl_Row_Att_NbFact.Dock = System.Windows.Forms.DockStyle.Fill
      Me.Lbl_Tbl_Row_Att_NbFact.Location = New System.Drawing.Point(52, 21)
      Me.Lbl_Tbl_Row_Att_NbFact.Margin = New System.Windows.Forms.Padding(0)
      Me.Lbl_Tbl_Row_Att_NbFact.Name = "Lbl_Tbl_Row_Att_NbFact"
      Me.Lbl_Tbl_Row_Att_NbFact.Size = New System.Drawing.Size(56, 19)
      Me.Lbl_Tbl_Row_Att_NbFact.StateCommon.ShortText.Color1 = System.Drawing.Color.Gray
      Me.Lbl_Tbl_Row_Att_NbFact.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
      Me.Lbl_Tbl_Row_Att_NbFact.StateCommon.ShortText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
      Me.Lbl_Tbl_Row_Att_NbFact.TabIndex = 5
      Me.Lbl_Tbl_Row_Att_NbFact.Values.Text = "999"
      '
      'Lbl_Tbl_Row_Paye_Somme
      '
      Me.Lbl_Tbl_Row_Paye_Somme.BackColor = System.Drawing.Color.PaleGreen
      Me.Lbl_Tbl_Row_Paye_Somme.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindEtatCompte, "SommePaye", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged, Nothing, "C2"))
      Me.Lbl_Tbl_Row_Paye_Somme.Dock = System.Windows.Forms.DockStyle.Fill
      Me.Lbl_Tbl_Row_Paye_Somme.ForeColor = System.Drawing.Color.DarkGreen
      Me.Lbl_Tbl_Row_Paye_Somme.Location = New System.Drawing.Point(109, 41)
      Me.Lbl_Tbl_Row_Paye_Somme.Margin = New System.Windows.Forms.Padding(0)
      Me.Lbl_Tbl_Row_Paye_Somme.Name = "Lbl_Tbl_Row_Paye_Somme"
      Me.Lbl_Tbl_Row_Paye_Somme.Size = New System.Drawing.Size(76, 19)
      Me.Lbl_Tbl_Row_Paye_Somme.StateCommon.ShortText.Color1 = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
      Me.Lbl_Tbl_Row_Paye_Somme.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
      Me.Lbl_Tbl_Row_Paye_Somme.StateCommon.ShortText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
      Me.Lbl_Tbl_Row_Paye_Somme.TabIndex = 7
      Me.Lbl_Tbl_Row_Paye_Somme.Values.Text = "9 999,99 €"
      '
      'Lbl_Tbl_Row_Paye
      '
      Me.Lbl_Tbl_Row_Paye.BackColor = System.Drawing.Color.Silver
      Me.Lbl_Tbl_Row_Paye.Dock = System.Windows.Forms.DockStyle.Fill
      Me.Lbl_Tbl_Row_Paye.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.Lbl_Tbl_Row_Paye.Location = New System.Drawing.Point(1, 41)
      Me.Lbl_Tbl_Row_Paye.Margin = New System.Windows.Forms.Padding(0)
      Me.Lbl_Tbl_Row_Paye.Name = "Lbl_Tbl_Row_Paye"
      Me.Lbl_Tbl_Row_Paye.Size = New System.Drawing.Size(50, 19)
      Me.Lbl_Tbl_Row_Paye.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
      Me.Lbl_Tbl_Row_Paye.StateCommon.ShortText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
      Me.Lbl_Tbl_Row_Paye.TabIndex = 8
      Me.Lbl_Tbl_Row_Paye.Values.Text = "Payé"
      '
      'Lbl_Tbl_Row_Impaye
      '
      Me.Lbl_Tbl_Row_Impaye.BackColor = System.Drawing.Color.Silver
      Me.Lbl_Tbl_Row_Impaye.Dock = System.Windows.Forms.DockStyle.Fill
      Me.Lbl_Tbl_Row_Impaye.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.Lbl_Tbl_Row_Impaye.Location = New System.Drawing.Point(1, 61)
      Me.Lbl_Tbl_Row_Impaye.Margin = New System.Windows.Forms.Padding(0)
      Me.Lbl_Tbl_Row_Impaye.Name = "Lbl_Tbl_Row_Impaye"
      Me.Lbl_Tbl_Row_Impaye.Size = New System.Drawing.Size(50, 19)
      Me.Lbl_Tbl_Row_Impaye.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
      Me.Lbl_Tbl_Row_Impaye.StateCommon.ShortText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
      Me.Lbl_Tbl_Row_Impaye.TabIndex = 9
      Me.Lbl_Tbl_Row_Impaye.Values.Text = "Impayé"
      '
      'Lbl_Tbl_Row_Annule
      '
      Me.Lbl_Tbl_Row_Annule.BackColor = System.Drawing.Color.Silver
      Me.Lbl_Tbl_Row_Annule.Dock = System.Windows.Forms.DockStyle.Fill
      Me.Lbl_Tbl_Row_Annule.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.Lbl_Tbl_Row_Annule.Location = New System.Drawing.Point(1, 81)
      Me.Lbl_Tbl_Row_Annule.Margin = New System.Windows.Forms.Padding(0)
      Me.Lbl_Tbl_Row_Annule.Name = "Lbl_Tbl_Row_Annule"
      Me.Lbl_Tbl_Row_Annule.Size = New System.Drawing.Size(50, 20)
      Me.Lbl_Tbl_Row_Annule.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
      Me.Lbl_Tbl_Row_Annule.StateCommon.ShortText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
      Me.Lbl_Tbl_Row_Annule.TabIndex = 10
      Me.Lbl_Tbl_Row_Annule.Values.Text = "Annulé"
      '
      'Lbl_Tbl_Row_Paye_NbFact
      '
      Me.Lbl_Tbl_Row_Paye_NbFact.BackColor = System.Drawing.Color.PaleGreen
      Me.Lbl_Tbl_Row_Paye_NbFact.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindEtatCompte, "NombreFacturePaye", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
      Me.Lbl_Tbl_Row_Paye_NbFact.Dock = System.Windows.Forms.DockStyle.Fill
      Me.Lbl_Tbl_Row_Paye_NbFact.ForeColor = System.Drawing.Color.DarkGreen
      Me.Lbl_Tbl_Row_Paye_NbFact.Location = New System.Drawing.Point(52, 41)
      Me.Lbl_Tbl_Row_Paye_NbFact.Margin = New System.Windows.Forms.Padding(0)
      Me.Lbl_Tbl_Row_Paye_NbFact.Name = "Lbl_Tbl_Row_Paye_NbFact"
      Me.Lbl_Tbl_Row_Paye_NbFact.Size = New System.Drawing.Size(56, 19)
      Me.Lbl_Tbl_Row_Paye_NbFact.StateCommon.ShortText.Color1 = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
      Me.Lbl_Tbl_Row_Paye_NbFact.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
      Me.Lbl_Tbl_Row_Paye_NbFact.StateCommon.ShortText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
      Me.Lbl_Tbl_Row_Paye_NbFact.TabIndex = 11
      Me.Lbl_Tbl_Row_Paye_NbFact.Values.Text = "999"
      '
      'Lbl_Tbl_Row_Impaye_NbFact
      '
      Me.Lbl_Tbl_Row_Impaye_NbFact.BackColor = System.Drawing.Color.Pink
      Me.Lbl_Tbl_Row_Impaye_NbFact.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindEtatCompte, "NombreFactureImpaye", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
      Me.Lbl_Tbl_Row_Impaye_NbFact.Dock = System.Windows.Forms.DockStyle.Fill
      Me.Lbl_Tbl_Row_Impaye_NbFact.ForeColor = System.Drawing.Color.Red
      Me.Lbl_Tbl_Row_Impaye_NbFact.Location = New System.Drawing.Point(52, 61)
      Me.Lbl_Tbl_Row_Impaye_NbFact.Margin = New System.Windows.Forms.Padding(0)
      Me.Lbl_Tbl_Row_Impaye_NbFact.Name = "Lbl_Tbl_Row_Impaye_NbFact"
      Me.Lbl_Tbl_Row_Impaye_NbFact.Size = New System.Drawing.Size(56, 19)
      Me.Lbl_Tbl_Row_Impaye_NbFact.StateCommon.ShortText.Color1 = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
      Me.Lbl_Tbl_Row_Impaye_NbFact.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
      Me.Lbl_Tbl_Row_Impaye_NbFact.StateCommon.ShortText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
      Me.Lbl_Tbl_Row_Impaye_NbFact.TabIndex = 12
      Me.Lbl_Tbl_Row_Impaye_NbFact.Values.Text = "999"
      '
      'Lbl_Tbl_Row_Impaye_Somme
      '
      Me.Lbl_Tbl_Row_Impaye_Somme.BackColor = System.Drawing.Color.Pink
      Me.Lbl_Tbl_Row_Impaye_Somme.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindEtatCompte, "SommeImpaye", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged, Nothing, "C2"))
      Me.Lbl_Tbl_Row_Impaye_Somme.Dock = System.Windows.Forms.DockStyle.Fill
      Me.Lbl_Tbl_Row_Impaye_Somme.ForeColor = System.Drawing.Color.Red
      Me.Lbl_Tbl_Row_Impaye_Somme.Location = New System.Drawing.Point(109, 61)
      Me.Lbl_Tbl_Row_Impaye_Somme.Margin = New System.Windows.Forms.Padding(0)
      Me.Lbl_Tbl_Row_Impaye_Somme.Name = "Lbl_Tbl_Row_Impaye_Somme"
      Me.Lbl_Tbl_Row_Impaye_Somme.Size = New System.Drawing.Size(76, 19)
      Me.Lbl_Tbl_Row_Impaye_Somme.StateCommon.ShortText.Color1 = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
      Me.Lbl_Tbl_Row_Impaye_Somme.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
      Me.Lbl_Tbl_Row_Impaye_Somme.StateCommon.ShortText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
      Me.Lbl_Tbl_Row_Impaye_Somme.TabIndex = 13
      Me.Lbl_Tbl_Row_Impaye_Somme.Values.Text = "9 999,99 €"
      '
      'Lbl_Tbl_Row_Annule_Somme
      '
      Me.Lbl_Tbl_Row_Annule_Somme.BackColor = System.Drawing.Color.Bisque
      Me.Lbl_Tbl_Row_Annule_Somme.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindEtatCompte, "SommeAnnule", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged, Nothing, "C2"))
      Me.Lbl_Tbl_Row_Annule_Somme.Dock = System.Windows.Forms.DockStyle.Fill
      Me.Lbl_Tbl_Row_Annule_Somme.ForeColor = System.Drawing.Color.Maroon
      Me.Lbl_Tbl_Row_Annule_Somme.Location = New System.Drawing.Point(109, 81)
      Me.Lbl_Tbl_Row_Annule_Somme.Margin = New System.Windows.Forms.Padding(0)
      Me.Lbl_Tbl_Row_Annule_Somme.Name = "Lbl_Tbl_Row_Annule_Somme"
      Me.Lbl_Tbl_Row_Annule_Somme.Size = New System.Drawing.Size(76, 20)
      Me.Lbl_Tbl_Row_Annule_Somme.StateCommon.ShortText.Color1 = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
      Me.Lbl_Tbl_Row_Annule_Somme.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
      Me.Lbl_Tbl_Row_Annule_Somme.StateCommon.ShortText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
      Me.Lbl_Tbl_Row_Annule_Somme.TabIndex = 14
      Me.Lbl_Tbl_Row_Annule_Somme.Values.Text = "9 999,99 €"
      '
      'Lbl_Tbl_Row_Annule_NbFact
      '
      Me.Lbl_Tbl_Row_Annule_NbFact.BackColor = System.Drawing.Color.Bisque
      Me.Lbl_Tbl_Row_Annule_NbFact.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindEtatCompte, "NombreFactureAnnule", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
      Me.Lbl_Tbl_Row_Annule_NbFact.Dock = System.Windows.Forms.DockStyle.Fill
      Me.Lbl_Tbl_Row_Annule_NbFact.ForeColor = System.Drawing.Color.Maroon
      Me.Lbl_Tbl_Row_Annule_NbFact.Location = New System.Drawing.Point(52, 81)
      Me.Lbl_Tbl_Row_Annule_NbFact.Margin = New System.Windows.Forms.Padding(0)
      Me.Lbl_Tbl_Row_Annule_NbFact.Name = "Lbl_Tbl_Row_Annule_NbFact"
      Me.Lbl_Tbl_Row_Annule_NbFact.Size = New System.Drawing.Size(56, 20)
      Me.Lbl_Tbl_Row_Annule_NbFact.StateCommon.ShortText.Color1 = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
      Me.Lbl_Tbl_Row_Annule_NbFact.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
      Me.Lbl_Tbl_Row_Annule_NbFact.StateCommon.ShortText.TextV = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Center
      Me.Lbl_Tbl_Row_Annule_NbFact.TabIndex = 15
      Me.Lbl_Tbl_Row_Annule_NbFact.Values.Text = "999"
      '
      'lblCoordCheptelSelect
      '
      Me.lblCoordCheptelSelect.AutoSize = False
      Me.lblCoordCheptelSelect.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindTiers, "AdresseCompleteAvecPaysTelFaxFormatted", True))
      Me.lblCoordCheptelSelect.Dock = System.Windows.Forms.DockStyle.Bottom
      Me.lblCoordCheptelSelect.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.lblCoordCheptelSelect.ForeColor = System.Drawing.Color.FromArgb(CType(CType(76, Byte), Integer), CType(CType(76, Byte), Integer), CType(CType(76, Byte), Integer))
      Me.lblCoordCheptelSelect.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.SuperTip
      Me.lblCoordCheptelSelect.Location = New System.Drawing.Point(0, 29)
      Me.lblCoordCheptelSelect.Name = "lblCoordCheptelSelect"
      Me.lblCoordCheptelSelect.Size = New System.Drawing.Size(332, 114)
      Me.lblCoordCheptelSelect.StateCommon.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.lblCoordCheptelSelect.Text = "TEST"
      Me.lblCoordCheptelSelect.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
      '
      'dBindTiers
      '
      Me.dBindTiers.DataSource = GetType(Lordaren.InterServices.Objets.Tiers)
      '
      'dGrid_Factures
      '
      Me.dGrid_Factures.AllowUserToAddRows = False
      Me.dGrid_Factures.AllowUserToDeleteRows = False
      Me.dGrid_Factures.AllowUserToResizeRows = False
      DataGridViewCellStyle1.BackColor = System.Drawing.Color.White
      DataGridViewCellStyle1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(198, Byte), Integer))
      DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.White
      Me.dGrid_Factures.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
      Me.dGrid_Factures.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.dGrid_Factures.AutoGenerateColumns = False
      Me.dGrid_Factures.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_LibOrganismeNomCourt, Me.Col_TypeFacture, Me.Col_NumOrdre, Me.Col_Annee, Me.Col_LibTypePrestation, Me.Col_LibStatutCourt, Me.Col_TotalTTC, Me.Col_TotalPaye, Me.Col_ResteAPayer, Me.Col_Annule, Me.Col_NumTitre, Me.Col_DtTitre, Me.col_LibelleAnneeMoisCL})
      Me.dGrid_Factures.DataSource = Me.dBindFactures
      Me.dGrid_Factures.DisableContextMenu = False
      Me.dGrid_Factures.DisableTopLeftMenu = False
      Me.dGrid_Factures.Location = New System.Drawing.Point(6, 49)
      Me.dGrid_Factures.MultiSelect = False
      Me.dGrid_Factures.Name = "dGrid_Factures"
      Me.dGrid_Factures.ReadOnly = True
      Me.dGrid_Factures.RowHeadersWidth = 15
      Me.dGrid_Factures.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
      Me.dGrid_Factures.Size = New System.Drawing.Size(760, 199)
      Me.dGrid_Factures.TabIndex = 1
      '
      'Col_LibOrganismeNomCourt
      '
      Me.Col_LibOrganismeNomCourt.DataPropertyName = "LibelleOrganismeNomCourt"
      DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
      Me.Col_LibOrganismeNomCourt.DefaultCellStyle = DataGridViewCellStyle2
      Me.Col_LibOrganismeNomCourt.FillWeight = 50.0!
      Me.Col_LibOrganismeNomCourt.Frozen = True
      Me.Col_LibOrganismeNomCourt.HeaderText = "Orga."
      Me.Col_LibOrganismeNomCourt.Name = "Col_LibOrganismeNomCourt"
      Me.Col_LibOrganismeNomCourt.ReadOnly = True
      Me.Col_LibOrganismeNomCourt.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
      Me.Col_LibOrganismeNomCourt.Width = 70
      '
      'Col_TypeFacture
      '
      Me.Col_TypeFacture.DataPropertyName = "TypeFacture"
      DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
      Me.Col_TypeFacture.DefaultCellStyle = DataGridViewCellStyle3
      Me.Col_TypeFacture.FillWeight = 25.0!
      Me.Col_TypeFacture.Frozen = True
      Me.Col_TypeFacture.HeaderText = "Ty."
      Me.Col_TypeFacture.Name = "Col_TypeFacture"
      Me.Col_TypeFacture.ReadOnly = True
      Me.Col_TypeFacture.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
      Me.Col_TypeFacture.ToolTipText = "Type de facture"
      Me.Col_TypeFacture.Width = 25
      '
      'Col_NumOrdre
      '
      Me.Col_NumOrdre.DataPropertyName = "LibelleNumeroOrdre"
      DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
      Me.Col_NumOrdre.DefaultCellStyle = DataGridViewCellStyle4
      Me.Col_NumOrdre.FillWeight = 40.0!
      Me.Col_NumOrdre.Frozen = True
      Me.Col_NumOrdre.HeaderText = "N° "
      Me.Col_NumOrdre.Name = "Col_NumOrdre"
      Me.Col_NumOrdre.ReadOnly = True
      Me.Col_NumOrdre.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
      Me.Col_NumOrdre.ToolTipText = "N° de la pièce"
      Me.Col_NumOrdre.Width = 40
      '
      'Col_Annee
      '
      Me.Col_Annee.DataPropertyName = "LibelleAnnee"
      DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
      Me.Col_Annee.DefaultCellStyle = DataGridViewCellStyle5
      Me.Col_Annee.FillWeight = 50.0!
      Me.Col_Annee.Frozen = True
      Me.Col_Annee.HeaderText = "Annee"
      Me.Col_Annee.Name = "Col_Annee"
      Me.Col_Annee.ReadOnly = True
      Me.Col_Annee.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
      Me.Col_Annee.Width = 50
      '
      'Col_LibTypePrestation
      '
      Me.Col_LibTypePrestation.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
      Me.Col_LibTypePrestation.DataPropertyName = "LibelleTypePrestation"
      DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
      Me.Col_LibTypePrestation.DefaultCellStyle = DataGridViewCellStyle6
      Me.Col_LibTypePrestation.Frozen = True
      Me.Col_LibTypePrestation.HeaderText = "Type Prestation"
      Me.Col_LibTypePrestation.Name = "Col_LibTypePrestation"
      Me.Col_LibTypePrestation.ReadOnly = True
      Me.Col_LibTypePrestation.Width = 110
      '
      'Col_LibStatutCourt
      '
      Me.Col_LibStatutCourt.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
      Me.Col_LibStatutCourt.DataPropertyName = "LibelleStatutCourt"
      DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
      Me.Col_LibStatutCourt.DefaultCellStyle = DataGridViewCellStyle7
      Me.Col_LibStatutCourt.HeaderText = "Statut"
      Me.Col_LibStatutCourt.Name = "Col_LibStatutCourt"
      Me.Col_LibStatutCourt.ReadOnly = True
      Me.Col_LibStatutCourt.Width = 64
      '
      'Col_TotalTTC
      '
      Me.Col_TotalTTC.DataPropertyName = "LibelleTotalTtc"
      DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
      DataGridViewCellStyle8.Format = "C2"
      Me.Col_TotalTTC.DefaultCellStyle = DataGridViewCellStyle8
      Me.Col_TotalTTC.FillWeight = 60.0!
      Me.Col_TotalTTC.HeaderText = "Tot. Fact."
      Me.Col_TotalTTC.Name = "Col_TotalTTC"
      Me.Col_TotalTTC.ReadOnly = True
      Me.Col_TotalTTC.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
      Me.Col_TotalTTC.Width = 60
      '
      'Col_TotalPaye
      '
      Me.Col_TotalPaye.DataPropertyName = "LibelleTotalPaye"
      DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
      DataGridViewCellStyle9.Format = "C2"
      Me.Col_TotalPaye.DefaultCellStyle = DataGridViewCellStyle9
      Me.Col_TotalPaye.FillWeight = 60.0!
      Me.Col_TotalPaye.HeaderText = "Tot. Paye"
      Me.Col_TotalPaye.Name = "Col_TotalPaye"
      Me.Col_TotalPaye.ReadOnly = True
      Me.Col_TotalPaye.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
      Me.Col_TotalPaye.Width = 60
      '
      'Col_ResteAPayer
      '
      Me.Col_ResteAPayer.DataPropertyName = "LibelleResteAPayer"
      DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
      DataGridViewCellStyle10.Format = "C2"
      Me.Col_ResteAPayer.DefaultCellStyle = DataGridViewCellStyle10
      Me.Col_ResteAPayer.FillWeight = 60.0!
      Me.Col_ResteAPayer.HeaderText = "Reste"
      Me.Col_ResteAPayer.Name = "Col_ResteAPayer"
      Me.Col_ResteAPayer.ReadOnly = True
      Me.Col_ResteAPayer.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
      Me.Col_ResteAPayer.Width = 60
      '
      'Col_Annule
      '
      Me.Col_Annule.DataPropertyName = "Annule"
      Me.Col_Annule.FillWeight = 30.0!
      Me.Col_Annule.HeaderText = "An."
      Me.Col_Annule.Name = "Col_Annule"
      Me.Col_Annule.ReadOnly = True
      Me.Col_Annule.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
      Me.Col_Annule.ToolTipText = "Facture annulée"
      Me.Col_Annule.Width = 30
      '
      'Col_NumTitre
      '
      Me.Col_NumTitre.DataPropertyName = "LibelleNumeroTitre"
      DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
      Me.Col_NumTitre.DefaultCellStyle = DataGridViewCellStyle11
      Me.Col_NumTitre.FillWeight = 50.0!
      Me.Col_NumTitre.HeaderText = "N° Titre"
      Me.Col_NumTitre.Name = "Col_NumTitre"
      Me.Col_NumTitre.ReadOnly = True
      Me.Col_NumTitre.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
      Me.Col_NumTitre.Width = 50
      '
      'Col_DtTitre
      '
      Me.Col_DtTitre.DataPropertyName = "LibelleDateTitre"
      DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
      Me.Col_DtTitre.DefaultCellStyle = DataGridViewCellStyle12
      Me.Col_DtTitre.FillWeight = 80.0!
      Me.Col_DtTitre.HeaderText = "Date titre"
      Me.Col_DtTitre.Name = "Col_DtTitre"
      Me.Col_DtTitre.ReadOnly = True
      Me.Col_DtTitre.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
      Me.Col_DtTitre.Width = 80
      '
      'col_LibelleAnneeMoisCL
      '
      Me.col_LibelleAnneeMoisCL.DataPropertyName = "LibelleAnneeMoisCL"
      DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
      Me.col_LibelleAnneeMoisCL.DefaultCellStyle = DataGridViewCellStyle13
      Me.col_LibelleAnneeMoisCL.FillWeight = 150.0!
      Me.col_LibelleAnneeMoisCL.HeaderText = "Période"
      Me.col_LibelleAnneeMoisCL.Name = "col_LibelleAnneeMoisCL"
      Me.col_LibelleAnneeMoisCL.ReadOnly = True
      Me.col_LibelleAnneeMoisCL.Width = 150
      '
      'dBindFactures
      '
      Me.dBindFactures.DataSource = GetType(Lordaren.Facturation.Objets.VisuFacture)
      '
      'Annee
      '
      Me.Annee.HeaderText = "An."
      Me.Annee.Name = "Annee"
      Me.Annee.ReadOnly = True
      Me.Annee.Width = 40
      '
      'Type
      '
      Me.Type.HeaderText = "Type"
      Me.Type.Name = "Type"
      Me.Type.ReadOnly = True
      '
      'Montant
      '
      Me.Montant.HeaderText = "Mont."
      Me.Montant.Name = "Montant"
      Me.Montant.ReadOnly = True
      '
      'DataGridViewTextBoxColumn1
      '
      Me.DataGridViewTextBoxColumn1.DataPropertyName = "Parent"
      Me.DataGridViewTextBoxColumn1.HeaderText = "Parent"
      Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
      '
      'DataGridViewTextBoxColumn2
      '
      Me.DataGridViewTextBoxColumn2.DataPropertyName = "Parent"
      Me.DataGridViewTextBoxColumn2.HeaderText = "Parent"
      Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
      '
      'grpInfoTiers
      '
      Me.grpInfoTiers.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.grpInfoTiers.Location = New System.Drawing.Point(3, 84)
      Me.grpInfoTiers.Name = "grpInfoTiers"
      Me.grpInfoTiers.Panel.Controls.Add(Me.lblCheptelFlague)
      Me.grpInfoTiers.Panel.Controls.Add(Me.PictureBox1)
      Me.grpInfoTiers.Panel.Controls.Add(Me.grpCoordTiers)
      Me.grpInfoTiers.Panel.Controls.Add(Me.Lbl_TitSelectTiers)
      Me.grpInfoTiers.Panel.Controls.Add(Me.ctlFindTiers)
      Me.grpInfoTiers.Size = New System.Drawing.Size(568, 158)
      Me.grpInfoTiers.StateCommon.Border.DrawBorders = CType(((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right)), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
      Me.grpInfoTiers.StateCommon.Border.Rounding = 7
      Me.grpInfoTiers.TabIndex = 2
      '
      'lblCheptelFlague
      '
      Me.lblCheptelFlague.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
      Me.lblCheptelFlague.Location = New System.Drawing.Point(63, 124)
      Me.lblCheptelFlague.Name = "lblCheptelFlague"
      Me.lblCheptelFlague.Size = New System.Drawing.Size(147, 24)
      Me.lblCheptelFlague.StateCommon.ShortText.Color1 = System.Drawing.Color.DarkRed
      Me.lblCheptelFlague.StateCommon.ShortText.Color2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
      Me.lblCheptelFlague.StateCommon.ShortText.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.TabSelected
      Me.lblCheptelFlague.TabIndex = 37
      Me.lblCheptelFlague.Values.Image = CType(resources.GetObject("lblCheptelFlague.Values.Image"), System.Drawing.Image)
      Me.lblCheptelFlague.Values.Text = "Cheptel flagué"
      '
      'PictureBox1
      '
      Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
      Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
      Me.PictureBox1.Location = New System.Drawing.Point(7, 89)
      Me.PictureBox1.Name = "PictureBox1"
      Me.PictureBox1.Size = New System.Drawing.Size(59, 60)
      Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
      Me.PictureBox1.TabIndex = 36
      Me.PictureBox1.TabStop = False
      '
      'grpCoordTiers
      '
      Me.grpCoordTiers.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.grpCoordTiers.GroupBackStyle = ComponentFactory.Krypton.Toolkit.PaletteBackStyle.GroupPanel
      Me.grpCoordTiers.GroupBorderStyle = ComponentFactory.Krypton.Toolkit.PaletteBorderStyle.GroupPanel
      Me.grpCoordTiers.Location = New System.Drawing.Point(225, 3)
      Me.grpCoordTiers.Name = "grpCoordTiers"
      Me.grpCoordTiers.Panel.Controls.Add(Me.lblCodeBellemex)
      Me.grpCoordTiers.Panel.Controls.Add(Me.lblNumTiers)
      Me.grpCoordTiers.Panel.Controls.Add(Me.lblCoordCheptelSelect)
      Me.grpCoordTiers.Size = New System.Drawing.Size(334, 145)
      Me.grpCoordTiers.TabIndex = 5
      '
      'lblCodeBellemex
      '
      Me.lblCodeBellemex.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindTiers, "CodeBellemex", True))
      Me.lblCodeBellemex.Dock = System.Windows.Forms.DockStyle.Right
      Me.lblCodeBellemex.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitlePanel
      Me.lblCodeBellemex.Location = New System.Drawing.Point(217, 0)
      Me.lblCodeBellemex.Name = "lblCodeBellemex"
      Me.lblCodeBellemex.Size = New System.Drawing.Size(115, 29)
      Me.lblCodeBellemex.TabIndex = 2
      Me.lblCodeBellemex.Values.Text = "E000456784"
      '
      'lblNumTiers
      '
      Me.lblNumTiers.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindTiers, "FormattedNumeroTiers", True))
      Me.lblNumTiers.Dock = System.Windows.Forms.DockStyle.Left
      Me.lblNumTiers.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitlePanel
      Me.lblNumTiers.Location = New System.Drawing.Point(0, 0)
      Me.lblNumTiers.Name = "lblNumTiers"
      Me.lblNumTiers.Size = New System.Drawing.Size(122, 29)
      Me.lblNumTiers.TabIndex = 0
      Me.lblNumTiers.Values.Text = "FR 67000000"
      '
      'Lbl_TitSelectTiers
      '
      Me.Lbl_TitSelectTiers.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
      Me.Lbl_TitSelectTiers.Location = New System.Drawing.Point(3, 3)
      Me.Lbl_TitSelectTiers.Name = "Lbl_TitSelectTiers"
      Me.Lbl_TitSelectTiers.Size = New System.Drawing.Size(166, 24)
      Me.Lbl_TitSelectTiers.TabIndex = 0
      Me.Lbl_TitSelectTiers.Values.Text = "Sélection d'un tiers"
      '
      'ctlFindTiers
      '
      Me.ctlFindTiers.AllowedTiers = Lordaren.InterServices.Objets.TiersFilterMode.CheptelOrBellemex
      Me.ctlFindTiers.AutoLoadTiers = False
      Me.ctlFindTiers.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
      Me.ctlFindTiers.Location = New System.Drawing.Point(3, 33)
      Me.ctlFindTiers.MaxLength = 8
      Me.ctlFindTiers.Name = "ctlFindTiers"
      Me.ctlFindTiers.Size = New System.Drawing.Size(204, 90)
      Me.ctlFindTiers.TabIndex = 1
      '
      'grpListeFactures
      '
      Me.grpListeFactures.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.grpListeFactures.Location = New System.Drawing.Point(3, 248)
      Me.grpListeFactures.Name = "grpListeFactures"
      Me.grpListeFactures.Panel.Controls.Add(Me.grpMajEtatRestes)
      Me.grpListeFactures.Panel.Controls.Add(Me.dGrid_Factures)
      Me.grpListeFactures.Panel.Controls.Add(Me.Lbl_TitListeFactures)
      Me.grpListeFactures.Size = New System.Drawing.Size(777, 257)
      Me.grpListeFactures.StateCommon.Border.DrawBorders = CType(((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right)), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
      Me.grpListeFactures.StateCommon.Border.Rounding = 7
      Me.grpListeFactures.TabIndex = 4
      '
      'grpMajEtatRestes
      '
      Me.grpMajEtatRestes.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.grpMajEtatRestes.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
      Me.grpMajEtatRestes.Location = New System.Drawing.Point(328, 3)
      Me.grpMajEtatRestes.Name = "grpMajEtatRestes"
      '
      'grpMajEtatRestes.Panel
      '
      Me.grpMajEtatRestes.Panel.Controls.Add(Me.txtDtDernMajRestes)
      Me.grpMajEtatRestes.Panel.Controls.Add(Me.txtUserMajRestes)
      Me.grpMajEtatRestes.Size = New System.Drawing.Size(440, 43)
      Me.grpMajEtatRestes.TabIndex = 27
      Me.grpMajEtatRestes.Values.Heading = "Dernière intégration d'un état des restes MUSE fournit par le service comptable"
      '
      'txtDtDernMajRestes
      '
      Me.txtDtDernMajRestes.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
      Me.txtDtDernMajRestes.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.txtDtDernMajRestes.LabelText = "Date"
      Me.txtDtDernMajRestes.Location = New System.Drawing.Point(3, 3)
      Me.txtDtDernMajRestes.MaxLength = 32767
      Me.txtDtDernMajRestes.Name = "txtDtDernMajRestes"
      Me.txtDtDernMajRestes.ReadOnly = True
      Me.txtDtDernMajRestes.Size = New System.Drawing.Size(151, 19)
      Me.txtDtDernMajRestes.TabIndex = 12
      Me.txtDtDernMajRestes.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
      Me.txtDtDernMajRestes.TextBackColor = System.Drawing.Color.Empty
      '
      'txtUserMajRestes
      '
      Me.txtUserMajRestes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.txtUserMajRestes.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
      Me.txtUserMajRestes.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.txtUserMajRestes.LabelText = "par"
      Me.txtUserMajRestes.Location = New System.Drawing.Point(160, 3)
      Me.txtUserMajRestes.MaxLength = 32767
      Me.txtUserMajRestes.Name = "txtUserMajRestes"
      Me.txtUserMajRestes.ReadOnly = True
      Me.txtUserMajRestes.Size = New System.Drawing.Size(273, 19)
      Me.txtUserMajRestes.TabIndex = 25
      Me.txtUserMajRestes.TextBackColor = System.Drawing.Color.Empty
      '
      'Lbl_TitListeFactures
      '
      Me.Lbl_TitListeFactures.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
      Me.Lbl_TitListeFactures.Location = New System.Drawing.Point(6, 12)
      Me.Lbl_TitListeFactures.Name = "Lbl_TitListeFactures"
      Me.Lbl_TitListeFactures.Size = New System.Drawing.Size(155, 24)
      Me.Lbl_TitListeFactures.TabIndex = 0
      Me.Lbl_TitListeFactures.Values.Text = "Liste des factures"
      '
      'Btn_Fermer
      '
      Me.Btn_Fermer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.Btn_Fermer.Location = New System.Drawing.Point(697, 509)
      Me.Btn_Fermer.Name = "Btn_Fermer"
      Me.Btn_Fermer.Size = New System.Drawing.Size(83, 25)
      Me.Btn_Fermer.TabIndex = 7
      Me.Btn_Fermer.Values.Image = CType(resources.GetObject("Btn_Fermer.Values.Image"), System.Drawing.Image)
      Me.Btn_Fermer.Values.Text = "Fermer"
      '
      'grpEtatCompte
      '
      Me.grpEtatCompte.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.grpEtatCompte.Location = New System.Drawing.Point(577, 84)
      Me.grpEtatCompte.Name = "grpEtatCompte"
      Me.grpEtatCompte.Panel.Controls.Add(Me.Tbl_EtatCompte)
      Me.grpEtatCompte.Panel.Controls.Add(Me.ctlOrganisme)
      Me.grpEtatCompte.Panel.Controls.Add(Me.KryptonLabel1)
      Me.grpEtatCompte.Size = New System.Drawing.Size(203, 158)
      Me.grpEtatCompte.StateCommon.Border.DrawBorders = CType(((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right)), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
      Me.grpEtatCompte.StateCommon.Border.Rounding = 7
      Me.grpEtatCompte.TabIndex = 3
      '
      'ctlOrganisme
      '
      Me.ctlOrganisme.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
      Me.ctlOrganisme.Comptabilite = Nothing
      Me.ctlOrganisme.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.ctlOrganisme.LoadMode = Lordaren.Winforms.Krypton.Controls.CtlOrganismeLoadMode.ToutOrganisme
      Me.ctlOrganisme.Location = New System.Drawing.Point(3, 24)
      Me.ctlOrganisme.Name = "ctlOrganisme"
      Me.ctlOrganisme.Organisme = Nothing
      Me.ctlOrganisme.Size = New System.Drawing.Size(184, 18)
      Me.ctlOrganisme.TabIndex = 1
      '
      'KryptonLabel1
      '
      Me.KryptonLabel1.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
      Me.KryptonLabel1.Location = New System.Drawing.Point(3, 3)
      Me.KryptonLabel1.Name = "KryptonLabel1"
      Me.KryptonLabel1.Size = New System.Drawing.Size(134, 24)
      Me.KryptonLabel1.TabIndex = 0
      Me.KryptonLabel1.Values.Text = "Etat du compte"
      '
      'btnPrintListeFactImpaye
      '
      Me.btnPrintListeFactImpaye.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
      Me.btnPrintListeFactImpaye.Location = New System.Drawing.Point(12, 509)
      Me.btnPrintListeFactImpaye.Name = "btnPrintListeFactImpaye"
      Me.btnPrintListeFactImpaye.Size = New System.Drawing.Size(187, 25)
      Me.btnPrintListeFactImpaye.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
      Me.btnPrintListeFactImpaye.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
      Me.btnPrintListeFactImpaye.TabIndex = 3
      Me.btnPrintListeFactImpaye.Values.Image = CType(resources.GetObject("btnPrintListeFactImpaye.Values.Image"), System.Drawing.Image)
      Me.btnPrintListeFactImpaye.Values.Text = "Impression - Etat des impayés"
      '
      'btnPrintListeFactImpayeFlagPasseports
      '
      Me.btnPrintListeFactImpayeFlagPasseports.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
      Me.btnPrintListeFactImpayeFlagPasseports.Location = New System.Drawing.Point(205, 509)
      Me.btnPrintListeFactImpayeFlagPasseports.Name = "btnPrintListeFactImpayeFlagPasseports"
      Me.btnPrintListeFactImpayeFlagPasseports.Size = New System.Drawing.Size(309, 25)
      Me.btnPrintListeFactImpayeFlagPasseports.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
      Me.btnPrintListeFactImpayeFlagPasseports.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
      Me.btnPrintListeFactImpayeFlagPasseports.TabIndex = 5
      Me.btnPrintListeFactImpayeFlagPasseports.Values.Image = CType(resources.GetObject("btnPrintListeFactImpayeFlagPasseports.Values.Image"), System.Drawing.Image)
      Me.btnPrintListeFactImpayeFlagPasseports.Values.Text = "Impression - Etat des impayés IPG pour flag passeports"
      '
      'btnLinkCdeBellemex
      '
      Me.btnLinkCdeBellemex.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
      Me.btnLinkCdeBellemex.Enabled = False
      Me.btnLinkCdeBellemex.Location = New System.Drawing.Point(520, 509)
      Me.btnLinkCdeBellemex.Name = "btnLinkCdeBellemex"
      Me.btnLinkCdeBellemex.Size = New System.Drawing.Size(173, 26)
      Me.btnLinkCdeBellemex.TabIndex = 6
      Me.btnLinkCdeBellemex.Values.Image = CType(resources.GetObject("btnLinkCdeBellemex.Values.Image"), System.Drawing.Image)
      Me.btnLinkCdeBellemex.Values.Text = "Voir la commande Bellemex"
      '
      'FactTiers
      '
      Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
      Me.BanniereImage = CType(resources.GetObject("$this.BanniereImage"), System.Drawing.Image)
      Me.BanniereTexte = "Cet écran vous permet de visualiser les factures d'un tiers"
      Me.BanniereTitre = "Tiers - Visualisation des factures"
      Me.ClientSize = New System.Drawing.Size(784, 561)
      Me.Controls.Add(Me.btnLinkCdeBellemex)
      Me.Controls.Add(Me.btnPrintListeFactImpayeFlagPasseports)
      Me.Controls.Add(Me.grpEtatCompte)
      Me.Controls.Add(Me.btnPrintListeFactImpaye)
      Me.Controls.Add(Me.Btn_Fermer)
      Me.Controls.Add(Me.grpListeFactures)
      Me.Controls.Add(Me.grpInfoTiers)
      Me.Cursor = System.Windows.Forms.Cursors.Default
      Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
      Me.MinimumSize = New System.Drawing.Size(800, 600)
      Me.Name = "FactTiers"
      Me.ShowBanniere = True
      Me.ShowStatusStrip = True
      Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
      Me.Text = "Facturation - Compte d'un tiers"
      Me.Controls.SetChildIndex(Me.grpInfoTiers, 0)
      Me.Controls.SetChildIndex(Me.grpListeFactures, 0)
      Me.Controls.SetChildIndex(Me.Btn_Fermer, 0)
      Me.Controls.SetChildIndex(Me.btnPrintListeFactImpaye, 0)
      Me.Controls.SetChildIndex(Me.grpEtatCompte, 0)
      Me.Controls.SetChildIndex(Me.btnPrintListeFactImpayeFlagPasseports, 0)
      Me.Controls.SetChildIndex(Me.btnLinkCdeBellemex, 0)
      Me.Tbl_EtatCompte.ResumeLayout(False)
      Me.Tbl_EtatCompte.PerformLayout()
      CType(Me.dBindEtatCompte, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.dBindTiers, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.dGrid_Factures, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.dBindFactures, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.grpInfoTiers.Panel, System.ComponentModel.ISupportInitialize).EndInit()
      Me.grpInfoTiers.Panel.ResumeLayout(False)
      Me.grpInfoTiers.Panel.PerformLayout()
      CType(Me.grpInfoTiers, System.ComponentModel.ISupportInitialize).EndInit()
      Me.grpInfoTiers.ResumeLayout(False)
      CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.grpCoordTiers.Panel, System.ComponentModel.ISupportInitialize).EndInit()
      Me.grpCoordTiers.Panel.ResumeLayout(False)
      Me.grpCoordTiers.Panel.PerformLayout()
      CType(Me.grpCoordTiers, System.ComponentModel.ISupportInitialize).EndInit()
      Me.grpCoordTiers.ResumeLayout(False)
      CType(Me.ctlFindTiers, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.grpListeFactures.Panel, System.ComponentModel.ISupportInitialize).EndInit()
      Me.grpListeFactures.Panel.ResumeLayout(False)
      Me.grpListeFactures.Panel.PerformLayout()
      CType(Me.grpListeFactures, System.ComponentModel.ISupportInitialize).EndInit()
      Me.grpListeFactures.ResumeLayout(False)
      CType(CType(Me.grpMajEtatRestes, ComponentFactory.Krypton.Toolkit.KryptonGroupBox).Panel, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.grpMajEtatRestes, ComponentFactory.Krypton.Toolkit.KryptonGroupBox).Panel.ResumeLayout(False)
      CType(Me.grpMajEtatRestes, System.ComponentModel.ISupportInitialize).EndInit()
      Me.grpMajEtatRestes.ResumeLayout(False)
      CType(Me.txtDtDernMajRestes, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.txtUserMajRestes, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.grpEtatCompte.Panel, System.ComponentModel.ISupportInitialize).EndInit()
      Me.grpEtatCompte.Panel.ResumeLayout(False)
      Me.grpEtatCompte.Panel.PerformLayout()
      CType(Me.grpEtatCompte, System.ComponentModel.ISupportInitialize).EndInit()
      Me.grpEtatCompte.ResumeLayout(False)
      CType(Me.ctlOrganisme, System.ComponentModel.ISupportInitialize).EndInit()
      Me.ResumeLayout(False)
      Me.PerformLayout()

   End Sub

   Private WithEvents dBindFactures As BindingSource
   Private WithEvents Annee As DataGridViewTextBoxColumn
   Private WithEvents Type As DataGridViewTextBoxColumn
   Private WithEvents Montant As DataGridViewTextBoxColumn
   Private WithEvents ctlFindTiers As Lordaren.Facturation.Winforms.Krypton.Controls.CtlFindFactTiers
   Private WithEvents lblCoordCheptelSelect As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
   Private WithEvents dGrid_Factures As GallaTor.Winforms.Krypton.Controls.DataGridView
   Private WithEvents FactureHTDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
   Private WithEvents FactureTTCDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
   Private WithEvents FactureTVADataGridViewTextBoxColumn As DataGridViewTextBoxColumn
   Private WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
   Private WithEvents LibelleCourtStatutDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
   Private WithEvents LibelleTypeFactureDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
   Private WithEvents LibelleLongStatutDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
   Private WithEvents DataGridViewTextBoxColumn2 As DataGridViewTextBoxColumn
   Private WithEvents Tbl_EtatCompte As System.Windows.Forms.TableLayoutPanel
   Private WithEvents Lbl_Tbl_Col_NbFact As ComponentFactory.Krypton.Toolkit.KryptonLabel
   Private WithEvents Lbl_Tbl_Col_Somme As ComponentFactory.Krypton.Toolkit.KryptonLabel
   Private WithEvents Lbl_Tbl_Row_Attente As ComponentFactory.Krypton.Toolkit.KryptonLabel
   Private WithEvents Lbl_Tbl_Row_Att_Somme As ComponentFactory.Krypton.Toolkit.KryptonLabel
   Private WithEvents Lbl_Tbl_Row_Att_NbFact As ComponentFactory.Krypton.Toolkit.KryptonLabel
   Private WithEvents Lbl_Tbl_Row_Paye_Somme As ComponentFactory.Krypton.Toolkit.KryptonLabel
   Private WithEvents Lbl_Tbl_Row_Paye As ComponentFactory.Krypton.Toolkit.KryptonLabel
   Private WithEvents Lbl_Tbl_Row_Impaye As ComponentFactory.Krypton.Toolkit.KryptonLabel
   Private WithEvents Lbl_Tbl_Row_Annule As ComponentFactory.Krypton.Toolkit.KryptonLabel
   Private WithEvents Lbl_Tbl_Row_Paye_NbFact As ComponentFactory.Krypton.Toolkit.KryptonLabel
   Private WithEvents Lbl_Tbl_Row_Impaye_NbFact As ComponentFactory.Krypton.Toolkit.KryptonLabel
   Private WithEvents Lbl_Tbl_Row_Impaye_Somme As ComponentFactory.Krypton.Toolkit.KryptonLabel
   Private WithEvents Lbl_Tbl_Row_Annule_Somme As ComponentFactory.Krypton.Toolkit.KryptonLabel
   Private WithEvents Lbl_Tbl_Row_Annule_NbFact As ComponentFactory.Krypton.Toolkit.KryptonLabel
   Private WithEvents grpInfoTiers As ComponentFactory.Krypton.Toolkit.KryptonGroup
   Private WithEvents Lbl_TitSelectTiers As ComponentFactory.Krypton.Toolkit.KryptonLabel
   Private WithEvents grpListeFactures As ComponentFactory.Krypton.Toolkit.KryptonGroup
   Private WithEvents Lbl_TitListeFactures As ComponentFactory.Krypton.Toolkit.KryptonLabel
   Private WithEvents Btn_Fermer As ComponentFactory.Krypton.Toolkit.KryptonButton
   Private WithEvents grpEtatCompte As ComponentFactory.Krypton.Toolkit.KryptonGroup
   Private WithEvents grpCoordTiers As ComponentFactory.Krypton.Toolkit.KryptonGroup
   Private WithEvents PictureBox1 As System.Windows.Forms.PictureBox
   Private WithEvents dBindTiers As System.Windows.Forms.BindingSource
   Private WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
   Private WithEvents dBindEtatCompte As System.Windows.Forms.BindingSource
   Private WithEvents ctlOrganisme As Lordaren.Winforms.Krypton.Controls.OrganismeSelector
   Private WithEvents lblCheptelFlague As ComponentFactory.Krypton.Toolkit.KryptonLabel
   Private WithEvents btnPrintListeFactImpaye As ComponentFactory.Krypton.Toolkit.KryptonButton
   Private WithEvents btnPrintListeFactImpayeFlagPasseports As ComponentFactory.Krypton.Toolkit.KryptonButton
   Private WithEvents lblCodeBellemex As ComponentFactory.Krypton.Toolkit.KryptonLinkLabel
   Private WithEvents lblNumTiers As ComponentFactory.Krypton.Toolkit.KryptonLabel
   Private WithEvents grpMajEtatRestes As GallaTor.Winforms.Krypton.Controls.GroupBoxPanel
   Private WithEvents txtDtDernMajRestes As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
   Private WithEvents txtUserMajRestes As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
   Friend WithEvents Col_LibOrganismeNomCourt As DataGridViewTextBoxColumn
   Friend WithEvents Col_TypeFacture As DataGridViewTextBoxColumn
   Friend WithEvents Col_NumOrdre As DataGridViewTextBoxColumn
   Friend WithEvents Col_Annee As DataGridViewTextBoxColumn
   Friend WithEvents Col_LibTypePrestation As DataGridViewTextBoxColumn
   Friend WithEvents Col_LibStatutCourt As DataGridViewTextBoxColumn
   Friend WithEvents Col_TotalTTC As DataGridViewTextBoxColumn
   Friend WithEvents Col_TotalPaye As DataGridViewTextBoxColumn
   Friend WithEvents Col_ResteAPayer As DataGridViewTextBoxColumn
   Friend WithEvents Col_Annule As DataGridViewCheckBoxColumn
   Friend WithEvents Col_NumTitre As DataGridViewTextBoxColumn
   Friend WithEvents Col_DtTitre As DataGridViewTextBoxColumn
   Friend WithEvents col_LibelleAnneeMoisCL As DataGridViewTextBoxColumn
   Private WithEvents btnLinkCdeBellemex As ComponentFactory.Krypton.Toolkit.KryptonButton
End Class
End Namespace
