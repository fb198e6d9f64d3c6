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
            Me.dGrid_Inventaire.Size = New System.Drawing.Size(760, 365)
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
            'StockDocCirc
            '
            Me.ClientSize = New System.Drawing.Size(784, 452)
            Me.Controls.Add(Me.lblStockRestant)
            Me.Controls.Add(Me.dGrid_Inventaire)
            Me.Controls.Add(Me.btnActualiser)
            Me.Controls.Add(Me.btnFermer)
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
    End Class

End Namespace
