Namespace Facturation.Winforms.Krypton.Forms.Compta
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public NotInheritable Class GestBordereauAtm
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
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GestBordereauAtm))
		Dim DataGridViewCellStyle24 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle22 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle23 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle25 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle26 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Me.Btn_Fermer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
		Me.dGrid_Bordereaux = New GallaTor.Winforms.Krypton.Controls.DataGridView()
		Me.Col_LibNumOrdre = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.colDateCreation = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.Col_DtCloture = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.Description = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.Col_Paiement_DtValidation = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.dBindBordereau = New System.Windows.Forms.BindingSource(Me.components)
		Me.KryptonGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
		Me.ctlAnnee = New GallaTor.Winforms.Krypton.Controls.AnneeSelector()
		Me.ctlOrganisme = New Lordaren.Winforms.Krypton.Controls.OrganismeSelector()
		Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
		Me.KryptonGroup2 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
		Me.ucMajBordereauATM = New Lordaren.Facturation.Winforms.Krypton.Controls.CtlMajBordereauAtm()
		Me.KryptonLabel2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
		CType(Me.dGrid_Bordereaux, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.dBindBordereau, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.KryptonGroup1.Panel.SuspendLayout()
		Me.KryptonGroup1.SuspendLayout()
		CType(Me.ctlAnnee, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.ctlOrganisme, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.KryptonGroup2.Panel.SuspendLayout()
		Me.KryptonGroup2.SuspendLayout()
		CType(Me.ucMajBordereauATM, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'Btn_Fermer
		'
		Me.Btn_Fermer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Btn_Fermer.Location = New System.Drawing.Point(541, 30)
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
		DataGridViewCellStyle24.BackColor = System.Drawing.Color.White
		DataGridViewCellStyle24.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(198, Byte), Integer))
		DataGridViewCellStyle24.SelectionForeColor = System.Drawing.Color.White
		Me.dGrid_Bordereaux.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle24
		Me.dGrid_Bordereaux.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.dGrid_Bordereaux.AutoGenerateColumns = False
		Me.dGrid_Bordereaux.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_LibNumOrdre, Me.colDateCreation, Me.Col_DtCloture, Me.Description, Me.Col_Paiement_DtValidation})
		Me.dGrid_Bordereaux.DataSource = Me.dBindBordereau
		Me.dGrid_Bordereaux.DisableContextMenu = False
		Me.dGrid_Bordereaux.DisableTopLeftMenu = False
		Me.dGrid_Bordereaux.Location = New System.Drawing.Point(3, 31)
		Me.dGrid_Bordereaux.MultiSelect = False
		Me.dGrid_Bordereaux.Name = "dGrid_Bordereaux"
		Me.dGrid_Bordereaux.ReadOnly = True
		Me.dGrid_Bordereaux.RowHeadersWidth = 20
		Me.dGrid_Bordereaux.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
		Me.dGrid_Bordereaux.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
		Me.dGrid_Bordereaux.Size = New System.Drawing.Size(608, 123)
		Me.dGrid_Bordereaux.TabIndex = 0
		'
		'Col_LibNumOrdre
		'
		Me.Col_LibNumOrdre.DataPropertyName = "LibelleNumeroOrdre"
		DataGridViewCellStyle22.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
		Me.Col_LibNumOrdre.DefaultCellStyle = DataGridViewCellStyle22
		Me.Col_LibNumOrdre.FillWeight = 75.0!
		Me.Col_LibNumOrdre.Frozen = True
		Me.Col_LibNumOrdre.HeaderText = "N° ordre"
		Me.Col_LibNumOrdre.Name = "Col_LibNumOrdre"
		Me.Col_LibNumOrdre.ReadOnly = True
		Me.Col_LibNumOrdre.ToolTipText = "N° d'ordre du lot"
		Me.Col_LibNumOrdre.Width = 75
		'
		'colDateCreation
		'
		Me.colDateCreation.DataPropertyName = "DateCreation"
		DataGridViewCellStyle23.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
		DataGridViewCellStyle23.Format = "d"
		Me.colDateCreation.DefaultCellStyle = DataGridViewCellStyle23
		Me.colDateCreation.HeaderText = "Créé le"
		Me.colDateCreation.Name = "colDateCreation"
		Me.colDateCreation.ReadOnly = True
		'
		'Col_DtCloture
		'
		Me.Col_DtCloture.DataPropertyName = "DateClotureCompte"
		DataGridViewCellStyle25.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
		DataGridViewCellStyle25.Format = "d"
		DataGridViewCellStyle25.NullValue = Nothing
		Me.Col_DtCloture.DefaultCellStyle = DataGridViewCellStyle25
		Me.Col_DtCloture.FillWeight = 80.0!
		Me.Col_DtCloture.HeaderText = "Dt. clôture"
		Me.Col_DtCloture.Name = "Col_DtCloture"
        Me.Col_DtCloture.ReadOnly = True
        Me.Col_DtCloture.Width = 80
        '
        'Description
        '
        Me.Description.DataPropertyName = "Description"
        Me.Description.HeaderText = "Description"
        Me.Description.Name = "Description"
        Me.Description.ReadOnly = True
        Me.Description.Width = 200
        '
        'Col_Paiement_DtValidation
        '
        Me.Col_Paiement_DtValidation.DataPropertyName = "DateValidation"
		DataGridViewCellStyle26.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
		Me.Col_Paiement_DtValidation.DefaultCellStyle = DataGridViewCellStyle26
		Me.Col_Paiement_DtValidation.FillWeight = 85.0!
		Me.Col_Paiement_DtValidation.HeaderText = "Dt. valid."
		Me.Col_Paiement_DtValidation.Name = "Col_Paiement_DtValidation"
		Me.Col_Paiement_DtValidation.ReadOnly = True
		Me.Col_Paiement_DtValidation.Width = 85
		'
		'dBindBordereau
		'
		Me.dBindBordereau.AllowNew = False
		Me.dBindBordereau.DataSource = GetType(Lordaren.Facturation.Objets.BordereauAtm)
		'
		'KryptonGroup1
		'
		Me.KryptonGroup1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.KryptonGroup1.Location = New System.Drawing.Point(2, 84)
		Me.KryptonGroup1.Name = "KryptonGroup1"
		'
		'KryptonGroup1.Panel
		'
		Me.KryptonGroup1.Panel.Controls.Add(Me.ctlAnnee)
		Me.KryptonGroup1.Panel.Controls.Add(Me.ctlOrganisme)
		Me.KryptonGroup1.Panel.Controls.Add(Me.KryptonLabel1)
		Me.KryptonGroup1.Panel.Controls.Add(Me.Btn_Fermer)
		Me.KryptonGroup1.Size = New System.Drawing.Size(621, 66)
		Me.KryptonGroup1.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
		Me.KryptonGroup1.StateCommon.Border.Rounding = 7
		Me.KryptonGroup1.TabIndex = 4
		'
		'ctlAnnee
		'
		Me.ctlAnnee.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Parent
		Me.ctlAnnee.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.ctlAnnee.Location = New System.Drawing.Point(170, 33)
		Me.ctlAnnee.Name = "ctlAnnee"
		Me.ctlAnnee.Size = New System.Drawing.Size(162, 18)
		Me.ctlAnnee.TabIndex = 12
		Me.ctlAnnee.Titre = "Exercice comptable"
		'
		'ctlOrganisme
		'
		Me.ctlOrganisme.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Parent
		Me.ctlOrganisme.Comptabilite = Nothing
		Me.ctlOrganisme.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.ctlOrganisme.LoadMode = Lordaren.Winforms.Krypton.Controls.CtlOrganismeLoadMode.UtiliserContexteSecurite
		Me.ctlOrganisme.Location = New System.Drawing.Point(7, 33)
		Me.ctlOrganisme.Name = "ctlOrganisme"
		Me.ctlOrganisme.Organisme = Nothing
		Me.ctlOrganisme.Size = New System.Drawing.Size(147, 18)
		Me.ctlOrganisme.TabIndex = 11
		'
		'KryptonLabel1
		'
		Me.KryptonLabel1.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
		Me.KryptonLabel1.Location = New System.Drawing.Point(3, 3)
		Me.KryptonLabel1.Name = "KryptonLabel1"
		Me.KryptonLabel1.Size = New System.Drawing.Size(187, 24)
		Me.KryptonLabel1.TabIndex = 8
		Me.KryptonLabel1.Values.Text = "Paramètres généraux"
		'
		'KryptonGroup2
		'
		Me.KryptonGroup2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.KryptonGroup2.Location = New System.Drawing.Point(2, 156)
		Me.KryptonGroup2.Name = "KryptonGroup2"
		'
		'KryptonGroup2.Panel
		'
		Me.KryptonGroup2.Panel.Controls.Add(Me.ucMajBordereauATM)
		Me.KryptonGroup2.Panel.Controls.Add(Me.KryptonLabel2)
		Me.KryptonGroup2.Panel.Controls.Add(Me.dGrid_Bordereaux)
		Me.KryptonGroup2.Size = New System.Drawing.Size(621, 390)
		Me.KryptonGroup2.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
		Me.KryptonGroup2.StateCommon.Border.Rounding = 7
		Me.KryptonGroup2.TabIndex = 5
		'
		'ucMajBordereauATM
		'
		Me.ucMajBordereauATM.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.ucMajBordereauATM.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Parent
		Me.ucMajBordereauATM.CodeAnnee = ""
		Me.ucMajBordereauATM.CodeOrganisme = ""
		Me.ucMajBordereauATM.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.ucMajBordereauATM.Location = New System.Drawing.Point(5, 160)
		Me.ucMajBordereauATM.Name = "ucMajBordereauATM"
		Me.ucMajBordereauATM.Size = New System.Drawing.Size(606, 221)
		Me.ucMajBordereauATM.TabIndex = 10
		'
		'KryptonLabel2
		'
		Me.KryptonLabel2.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
		Me.KryptonLabel2.Location = New System.Drawing.Point(3, 3)
		Me.KryptonLabel2.Name = "KryptonLabel2"
		Me.KryptonLabel2.Size = New System.Drawing.Size(224, 24)
		Me.KryptonLabel2.TabIndex = 9
		Me.KryptonLabel2.Values.Text = "Liste des bordereaux ATM"
		'
		'GestBordereauAtm
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BanniereImage = CType(resources.GetObject("$this.BanniereImage"), System.Drawing.Image)
		Me.BanniereTexte = "Cette fenêtre permet de gérer les bordereaux de retransmission à l'ATM. Double-cli" & _
    "quez sur l'un des bordereaux pour le modifier."
		Me.BanniereTitre = "Gestion des bordereaux ATM"
		Me.ClientSize = New System.Drawing.Size(627, 576)
		Me.Controls.Add(Me.KryptonGroup2)
		Me.Controls.Add(Me.KryptonGroup1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MinimumSize = New System.Drawing.Size(643, 615)
		Me.Name = "GestBordereauAtm"
		Me.ShowBanniere = True
		Me.ShowStatusStrip = True
		Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Facturation - Gestion des lots de paiement"
		Me.Controls.SetChildIndex(Me.KryptonGroup1, 0)
		Me.Controls.SetChildIndex(Me.KryptonGroup2, 0)
		CType(Me.dGrid_Bordereaux, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.dBindBordereau, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).EndInit()
		Me.KryptonGroup1.Panel.ResumeLayout(False)
		Me.KryptonGroup1.Panel.PerformLayout()
		CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.KryptonGroup1.ResumeLayout(False)
		CType(Me.ctlAnnee, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.ctlOrganisme, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).EndInit()
		Me.KryptonGroup2.Panel.ResumeLayout(False)
		Me.KryptonGroup2.Panel.PerformLayout()
		CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).EndInit()
		Me.KryptonGroup2.ResumeLayout(False)
		CType(Me.ucMajBordereauATM, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
    Private WithEvents Btn_Fermer As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents dBindBordereau As System.Windows.Forms.BindingSource

    Private WithEvents dGrid_Bordereaux As GallaTor.Winforms.Krypton.Controls.DataGridView
    Private WithEvents Col_DtEmission As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents KryptonGroup1 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonGroup2 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents KryptonLabel2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents ctlOrganisme As Lordaren.Winforms.Krypton.Controls.OrganismeSelector
    Private WithEvents ctlAnnee As GallaTor.Winforms.Krypton.Controls.AnneeSelector
    Private WithEvents ucMajBordereauATM As Lordaren.Facturation.Winforms.Krypton.Controls.CtlMajBordereauAtm
    Private WithEvents Col_LibNumOrdre As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents colDateCreation As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents Col_DtCloture As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents Description As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents Col_Paiement_DtValidation As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
End Namespace
