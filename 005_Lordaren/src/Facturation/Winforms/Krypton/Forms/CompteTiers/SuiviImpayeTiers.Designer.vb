Namespace Facturation.Winforms.Krypton.Forms.CompteTiers

    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class SuiviImpayeTiers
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

        'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form.
        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container()
            Me.txtNbMois = New ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown()
            Me.txtDtMaxTitre = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
            Me.btnRechercher = New ComponentFactory.Krypton.Toolkit.KryptonButton()
            Me.dGrid_Suivis = New GallaTor.Winforms.Krypton.Controls.DataGridView()
            Me.Col_IdentifiantTiers = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.Col_DenominationTiers = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.Col_CommuneTiers = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.Col_NomAgentCL = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.Col_NombreFactures = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.Col_TotalImpayeTtc = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.Col_FlagPasseport = New System.Windows.Forms.DataGridViewCheckBoxColumn()
            Me.dBindSuivis = New System.Windows.Forms.BindingSource(Me.components)
            Me.btnViewDetail = New ComponentFactory.Krypton.Toolkit.KryptonButton()
            Me.btnPrintListe = New ComponentFactory.Krypton.Toolkit.KryptonButton()
            Me.btnFermer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
            CType(Me.txtDtMaxTitre, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.dGrid_Suivis, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.dBindSuivis, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'txtNbMois
            '
            Me.txtNbMois.Location = New System.Drawing.Point(12, 12)
            Me.txtNbMois.Maximum = New Decimal(New Integer() {120, 0, 0, 0})
            Me.txtNbMois.Name = "txtNbMois"
            Me.txtNbMois.Size = New System.Drawing.Size(60, 22)
            Me.txtNbMois.TabIndex = 0
            Me.txtNbMois.Value = New Decimal(New Integer() {3, 0, 0, 0})
            '
            'txtDtMaxTitre
            '
            Me.txtDtMaxTitre.LabelText = "Titres émis avant le"
            Me.txtDtMaxTitre.Location = New System.Drawing.Point(12, 12)
            Me.txtDtMaxTitre.Name = "txtDtMaxTitre"
            Me.txtDtMaxTitre.Size = New System.Drawing.Size(250, 22)
            Me.txtDtMaxTitre.TabIndex = 1
            '
            'btnRechercher
            '
            Me.btnRechercher.Location = New System.Drawing.Point(280, 10)
            Me.btnRechercher.Name = "btnRechercher"
            Me.btnRechercher.Size = New System.Drawing.Size(100, 25)
            Me.btnRechercher.TabIndex = 2
            Me.btnRechercher.Values.Text = "Rechercher"
            '
            'dGrid_Suivis
            '
            Me.dGrid_Suivis.AllowUserToAddRows = False
            Me.dGrid_Suivis.AllowUserToDeleteRows = False
            Me.dGrid_Suivis.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.dGrid_Suivis.AutoGenerateColumns = False
            Me.dGrid_Suivis.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_IdentifiantTiers, Me.Col_DenominationTiers, Me.Col_CommuneTiers, Me.Col_NomAgentCL, Me.Col_NombreFactures, Me.Col_TotalImpayeTtc, Me.Col_FlagPasseport})
            Me.dGrid_Suivis.DataSource = Me.dBindSuivis
            Me.dGrid_Suivis.Location = New System.Drawing.Point(12, 45)
            Me.dGrid_Suivis.MultiSelect = False
            Me.dGrid_Suivis.Name = "dGrid_Suivis"
            Me.dGrid_Suivis.ReadOnly = True
            Me.dGrid_Suivis.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
            Me.dGrid_Suivis.Size = New System.Drawing.Size(760, 360)
            Me.dGrid_Suivis.TabIndex = 3
            '
            'Col_IdentifiantTiers
            '
            Me.Col_IdentifiantTiers.DataPropertyName = "IdentifiantTiers"
            Me.Col_IdentifiantTiers.HeaderText = "Cheptel"
            Me.Col_IdentifiantTiers.Name = "Col_IdentifiantTiers"
            '
            'Col_DenominationTiers
            '
            Me.Col_DenominationTiers.DataPropertyName = "DenominationTiers"
            Me.Col_DenominationTiers.HeaderText = "Dénomination"
            Me.Col_DenominationTiers.Name = "Col_DenominationTiers"
            Me.Col_DenominationTiers.Width = 200
            '
            'Col_CommuneTiers
            '
            Me.Col_CommuneTiers.DataPropertyName = "CommuneTiers"
            Me.Col_CommuneTiers.HeaderText = "Commune"
            Me.Col_CommuneTiers.Name = "Col_CommuneTiers"
            '
            'Col_NomAgentCL
            '
            Me.Col_NomAgentCL.DataPropertyName = "NomAgentCL"
            Me.Col_NomAgentCL.HeaderText = "Secteur CL"
            Me.Col_NomAgentCL.Name = "Col_NomAgentCL"
            '
            'Col_NombreFactures
            '
            Me.Col_NombreFactures.DataPropertyName = "NombreFactures"
            Me.Col_NombreFactures.HeaderText = "Nb fact."
            Me.Col_NombreFactures.Name = "Col_NombreFactures"
            Me.Col_NombreFactures.Width = 60
            '
            'Col_TotalImpayeTtc
            '
            Me.Col_TotalImpayeTtc.DataPropertyName = "TotalImpayeTtc"
            Me.Col_TotalImpayeTtc.DefaultCellStyle = New System.Windows.Forms.DataGridViewCellStyle() With {.Format = "C2", .Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight}
            Me.Col_TotalImpayeTtc.HeaderText = "Impayé TTC"
            Me.Col_TotalImpayeTtc.Name = "Col_TotalImpayeTtc"
            '
            'Col_FlagPasseport
            '
            Me.Col_FlagPasseport.DataPropertyName = "FlagPasseport"
            Me.Col_FlagPasseport.HeaderText = "Flagué"
            Me.Col_FlagPasseport.Name = "Col_FlagPasseport"
            Me.Col_FlagPasseport.Width = 50
            '
            'dBindSuivis
            '
            Me.dBindSuivis.DataSource = GetType(Lordaren.Facturation.Objets.SuiviImpaye)
            '
            'btnViewDetail
            '
            Me.btnViewDetail.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.btnViewDetail.Location = New System.Drawing.Point(12, 415)
            Me.btnViewDetail.Name = "btnViewDetail"
            Me.btnViewDetail.Size = New System.Drawing.Size(100, 25)
            Me.btnViewDetail.TabIndex = 4
            Me.btnViewDetail.Values.Text = "Détail"
            '
            'btnPrintListe
            '
            Me.btnPrintListe.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.btnPrintListe.Location = New System.Drawing.Point(120, 415)
            Me.btnPrintListe.Name = "btnPrintListe"
            Me.btnPrintListe.Size = New System.Drawing.Size(100, 25)
            Me.btnPrintListe.TabIndex = 5
            Me.btnPrintListe.Values.Text = "Imprimer"
            '
            'btnFermer
            '
            Me.btnFermer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.btnFermer.Location = New System.Drawing.Point(702, 415)
            Me.btnFermer.Name = "btnFermer"
            Me.btnFermer.Size = New System.Drawing.Size(70, 25)
            Me.btnFermer.TabIndex = 6
            Me.btnFermer.Values.Text = "Fermer"
            '
            'SuiviImpayeTiers
            '
            Me.ClientSize = New System.Drawing.Size(784, 452)
            Me.Controls.Add(Me.txtNbMois)
            Me.Controls.Add(Me.txtDtMaxTitre)
            Me.Controls.Add(Me.btnRechercher)
            Me.Controls.Add(Me.dGrid_Suivis)
            Me.Controls.Add(Me.btnViewDetail)
            Me.Controls.Add(Me.btnPrintListe)
            Me.Controls.Add(Me.btnFermer)
            Me.Name = "SuiviImpayeTiers"
            Me.Text = "Suivi des impayés des cheptels"
            CType(Me.txtDtMaxTitre, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.dGrid_Suivis, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.dBindSuivis, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)

        End Sub
        Friend WithEvents txtNbMois As ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown
        Friend WithEvents txtDtMaxTitre As GallaTor.Winforms.Krypton.Controls.LabeledDateSelector
        Friend WithEvents btnRechercher As ComponentFactory.Krypton.Toolkit.KryptonButton
        Friend WithEvents dGrid_Suivis As GallaTor.Winforms.Krypton.Controls.DataGridView
        Friend WithEvents Col_IdentifiantTiers As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents Col_DenominationTiers As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents Col_CommuneTiers As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents Col_NomAgentCL As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents Col_NombreFactures As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents Col_TotalImpayeTtc As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents Col_FlagPasseport As System.Windows.Forms.DataGridViewCheckBoxColumn
        Friend WithEvents dBindSuivis As System.Windows.Forms.BindingSource
        Friend WithEvents btnViewDetail As ComponentFactory.Krypton.Toolkit.KryptonButton
        Friend WithEvents btnPrintListe As ComponentFactory.Krypton.Toolkit.KryptonButton
        Friend WithEvents btnFermer As ComponentFactory.Krypton.Toolkit.KryptonButton
    End Class

End Namespace
