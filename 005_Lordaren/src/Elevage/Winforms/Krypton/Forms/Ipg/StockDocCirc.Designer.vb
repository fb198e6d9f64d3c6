Namespace Elevage.Winforms.Krypton.Forms.Ipg

    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class StockDocCirc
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
            Me.lblStockRestant = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
            Me.dGrid_Inventaire = New GallaTor.Winforms.Krypton.Controls.DataGridView()
            Me.Col_LibelleDateOperation = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.Col_LibelleSourceMvtDocCirc = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.Col_LibelleTypeOperation = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.Col_FormattedNumeroTiers = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.Col_DenominationTiers = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.Col_LibelleNombreDocuments = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.Col_Commentaire = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.dBindInventaire = New System.Windows.Forms.BindingSource(Me.components)
            Me.btnActualiser = New ComponentFactory.Krypton.Toolkit.KryptonButton()
            Me.btnFermer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
            Me.lblTypeOperation = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
            Me.cmbTypeOperation = New ComponentFactory.Krypton.Toolkit.KryptonComboBox()
            Me.ckRetrait = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
            Me.lblNombreDocuments = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
            Me.nudNombreDocuments = New ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown()
            Me.lblDateOperation = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
            Me.dtpDateOperation = New System.Windows.Forms.DateTimePicker()
            Me.lblTiers = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
            Me.txtNumeroTiers = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
            Me.lblCommentaire = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
            Me.txtCommentaire = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
            Me.btnEnregistrer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
            CType(Me.dGrid_Inventaire, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.dBindInventaire, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'lblStockRestant
            '
            Me.lblStockRestant.Location = New System.Drawing.Point(12, 12)
            Me.lblStockRestant.Name = "lblStockRestant"
            Me.lblStockRestant.Size = New System.Drawing.Size(300, 20)
            Me.lblStockRestant.TabIndex = 0
            Me.lblStockRestant.Values.Text = "Stock restant :"
            '
            'dGrid_Inventaire
            '
            Me.dGrid_Inventaire.AllowUserToAddRows = False
            Me.dGrid_Inventaire.AllowUserToDeleteRows = False
            Me.dGrid_Inventaire.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.dGrid_Inventaire.AutoGenerateColumns = False
            Me.dGrid_Inventaire.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_LibelleDateOperation, Me.Col_LibelleSourceMvtDocCirc, Me.Col_LibelleTypeOperation, Me.Col_FormattedNumeroTiers, Me.Col_DenominationTiers, Me.Col_LibelleNombreDocuments, Me.Col_Commentaire})
            Me.dGrid_Inventaire.DataSource = Me.dBindInventaire
            Me.dGrid_Inventaire.Location = New System.Drawing.Point(12, 40)
            Me.dGrid_Inventaire.Name = "dGrid_Inventaire"
            Me.dGrid_Inventaire.ReadOnly = True
            Me.dGrid_Inventaire.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
            Me.dGrid_Inventaire.Size = New System.Drawing.Size(760, 300)
            Me.dGrid_Inventaire.TabIndex = 1
            '
            'Col_LibelleDateOperation
            '
            Me.Col_LibelleDateOperation.DataPropertyName = "LibelleDateOperation"
            Me.Col_LibelleDateOperation.HeaderText = "Date"
            Me.Col_LibelleDateOperation.Name = "Col_LibelleDateOperation"
            Me.Col_LibelleDateOperation.Width = 80
            '
            'Col_LibelleSourceMvtDocCirc
            '
            Me.Col_LibelleSourceMvtDocCirc.DataPropertyName = "LibelleSourceMvtDocCirc"
            Me.Col_LibelleSourceMvtDocCirc.HeaderText = "Source"
            Me.Col_LibelleSourceMvtDocCirc.Name = "Col_LibelleSourceMvtDocCirc"
            '
            'Col_LibelleTypeOperation
            '
            Me.Col_LibelleTypeOperation.DataPropertyName = "LibelleTypeOperation"
            Me.Col_LibelleTypeOperation.HeaderText = "Opération"
            Me.Col_LibelleTypeOperation.Name = "Col_LibelleTypeOperation"
            '
            'Col_FormattedNumeroTiers
            '
            Me.Col_FormattedNumeroTiers.DataPropertyName = "FormattedNumeroTiers"
            Me.Col_FormattedNumeroTiers.HeaderText = "Tiers"
            Me.Col_FormattedNumeroTiers.Name = "Col_FormattedNumeroTiers"
            '
            'Col_DenominationTiers
            '
            Me.Col_DenominationTiers.DataPropertyName = "DenominationTiers"
            Me.Col_DenominationTiers.HeaderText = "Dénomination"
            Me.Col_DenominationTiers.Name = "Col_DenominationTiers"
            Me.Col_DenominationTiers.Width = 160
            '
            'Col_LibelleNombreDocuments
            '
            Me.Col_LibelleNombreDocuments.DataPropertyName = "LibelleNombreDocuments"
            Me.Col_LibelleNombreDocuments.HeaderText = "Nb documents"
            Me.Col_LibelleNombreDocuments.Name = "Col_LibelleNombreDocuments"
            '
            'Col_Commentaire
            '
            Me.Col_Commentaire.DataPropertyName = "Commentaire"
            Me.Col_Commentaire.HeaderText = "Commentaire"
            Me.Col_Commentaire.Name = "Col_Commentaire"
            Me.Col_Commentaire.Width = 160
            '
            'dBindInventaire
            '
            Me.dBindInventaire.DataSource = GetType(Lordaren.Facturation.Objets.InventaireDocCirc)
            '
            'btnActualiser
            '
            Me.btnActualiser.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.btnActualiser.Location = New System.Drawing.Point(12, 415)
            Me.btnActualiser.Name = "btnActualiser"
            Me.btnActualiser.Size = New System.Drawing.Size(100, 25)
            Me.btnActualiser.TabIndex = 2
            Me.btnActualiser.Values.Text = "Actualiser"
            '
            'btnFermer
            '
            Me.btnFermer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.btnFermer.Location = New System.Drawing.Point(702, 415)
            Me.btnFermer.Name = "btnFermer"
            Me.btnFermer.Size = New System.Drawing.Size(70, 25)
            Me.btnFermer.TabIndex = 3
            Me.btnFermer.Values.Text = "Fermer"
            '
            'lblTypeOperation
            '
            Me.lblTypeOperation.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.lblTypeOperation.Location = New System.Drawing.Point(12, 348)
            Me.lblTypeOperation.Name = "lblTypeOperation"
            Me.lblTypeOperation.Values.Text = "Opération"
            '
            'cmbTypeOperation
            '
            Me.cmbTypeOperation.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.cmbTypeOperation.DisplayMember = "LibRef"
            Me.cmbTypeOperation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cmbTypeOperation.Location = New System.Drawing.Point(12, 368)
            Me.cmbTypeOperation.Name = "cmbTypeOperation"
            Me.cmbTypeOperation.Size = New System.Drawing.Size(160, 21)
            Me.cmbTypeOperation.TabIndex = 4
            '
            'ckRetrait
            '
            Me.ckRetrait.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.ckRetrait.Location = New System.Drawing.Point(180, 368)
            Me.ckRetrait.Name = "ckRetrait"
            Me.ckRetrait.TabIndex = 5
            Me.ckRetrait.Values.Text = "Retrait"
            '
            'lblNombreDocuments
            '
            Me.lblNombreDocuments.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.lblNombreDocuments.Location = New System.Drawing.Point(262, 348)
            Me.lblNombreDocuments.Name = "lblNombreDocuments"
            Me.lblNombreDocuments.Values.Text = "Nb documents"
            '
            'nudNombreDocuments
            '
            Me.nudNombreDocuments.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.nudNombreDocuments.Location = New System.Drawing.Point(262, 368)
            Me.nudNombreDocuments.Maximum = New Decimal(New Integer() {999999, 0, 0, 0})
            Me.nudNombreDocuments.Name = "nudNombreDocuments"
            Me.nudNombreDocuments.Size = New System.Drawing.Size(80, 21)
            Me.nudNombreDocuments.TabIndex = 6
            '
            'lblDateOperation
            '
            Me.lblDateOperation.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.lblDateOperation.Location = New System.Drawing.Point(350, 348)
            Me.lblDateOperation.Name = "lblDateOperation"
            Me.lblDateOperation.Values.Text = "Date"
            '
            'dtpDateOperation
            '
            Me.dtpDateOperation.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.dtpDateOperation.Format = System.Windows.Forms.DateTimePickerFormat.Short
            Me.dtpDateOperation.Location = New System.Drawing.Point(350, 368)
            Me.dtpDateOperation.Name = "dtpDateOperation"
            Me.dtpDateOperation.Size = New System.Drawing.Size(100, 21)
            Me.dtpDateOperation.TabIndex = 7
            '
            'lblTiers
            '
            Me.lblTiers.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.lblTiers.Location = New System.Drawing.Point(458, 348)
            Me.lblTiers.Name = "lblTiers"
            Me.lblTiers.Values.Text = "Tiers"
            '
            'txtNumeroTiers
            '
            Me.txtNumeroTiers.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.txtNumeroTiers.Location = New System.Drawing.Point(458, 368)
            Me.txtNumeroTiers.MaxLength = 16
            Me.txtNumeroTiers.Name = "txtNumeroTiers"
            Me.txtNumeroTiers.Size = New System.Drawing.Size(120, 21)
            Me.txtNumeroTiers.TabIndex = 8
            '
            'lblCommentaire
            '
            Me.lblCommentaire.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.lblCommentaire.Location = New System.Drawing.Point(586, 348)
            Me.lblCommentaire.Name = "lblCommentaire"
            Me.lblCommentaire.Values.Text = "Commentaire"
            '
            'txtCommentaire
            '
            Me.txtCommentaire.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.txtCommentaire.Location = New System.Drawing.Point(586, 368)
            Me.txtCommentaire.MaxLength = 250
            Me.txtCommentaire.Name = "txtCommentaire"
            Me.txtCommentaire.Size = New System.Drawing.Size(186, 21)
            Me.txtCommentaire.TabIndex = 9
            '
            'btnEnregistrer
            '
            Me.btnEnregistrer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.btnEnregistrer.Location = New System.Drawing.Point(120, 415)
            Me.btnEnregistrer.Name = "btnEnregistrer"
            Me.btnEnregistrer.Size = New System.Drawing.Size(160, 25)
            Me.btnEnregistrer.TabIndex = 10
            Me.btnEnregistrer.Values.Text = "Enregistrer le mouvement"
            '
            'StockDocCirc
            '
            Me.ClientSize = New System.Drawing.Size(784, 452)
            Me.Controls.Add(Me.lblStockRestant)
            Me.Controls.Add(Me.dGrid_Inventaire)
            Me.Controls.Add(Me.btnActualiser)
            Me.Controls.Add(Me.btnFermer)
            Me.Controls.Add(Me.lblTypeOperation)
            Me.Controls.Add(Me.cmbTypeOperation)
            Me.Controls.Add(Me.ckRetrait)
            Me.Controls.Add(Me.lblNombreDocuments)
            Me.Controls.Add(Me.nudNombreDocuments)
            Me.Controls.Add(Me.lblDateOperation)
            Me.Controls.Add(Me.dtpDateOperation)
            Me.Controls.Add(Me.lblTiers)
            Me.Controls.Add(Me.txtNumeroTiers)
            Me.Controls.Add(Me.lblCommentaire)
            Me.Controls.Add(Me.txtCommentaire)
            Me.Controls.Add(Me.btnEnregistrer)
            Me.Name = "StockDocCirc"
            Me.Text = "Suivi du stock de documents de circulation"
            CType(Me.dGrid_Inventaire, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.dBindInventaire, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)
            Me.PerformLayout()

        End Sub
        Friend WithEvents lblStockRestant As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Friend WithEvents dGrid_Inventaire As GallaTor.Winforms.Krypton.Controls.DataGridView
        Friend WithEvents Col_LibelleDateOperation As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents Col_LibelleSourceMvtDocCirc As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents Col_LibelleTypeOperation As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents Col_FormattedNumeroTiers As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents Col_DenominationTiers As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents Col_LibelleNombreDocuments As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents Col_Commentaire As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents dBindInventaire As System.Windows.Forms.BindingSource
        Friend WithEvents btnActualiser As ComponentFactory.Krypton.Toolkit.KryptonButton
        Friend WithEvents btnFermer As ComponentFactory.Krypton.Toolkit.KryptonButton
        Friend WithEvents lblTypeOperation As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Friend WithEvents cmbTypeOperation As ComponentFactory.Krypton.Toolkit.KryptonComboBox
        Friend WithEvents ckRetrait As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
        Friend WithEvents lblNombreDocuments As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Friend WithEvents nudNombreDocuments As ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown
        Friend WithEvents lblDateOperation As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Friend WithEvents dtpDateOperation As System.Windows.Forms.DateTimePicker
        Friend WithEvents lblTiers As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Friend WithEvents txtNumeroTiers As ComponentFactory.Krypton.Toolkit.KryptonTextBox
        Friend WithEvents lblCommentaire As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Friend WithEvents txtCommentaire As ComponentFactory.Krypton.Toolkit.KryptonTextBox
        Friend WithEvents btnEnregistrer As ComponentFactory.Krypton.Toolkit.KryptonButton
    End Class

End Namespace
