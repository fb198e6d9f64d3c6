Namespace Forms.Compta
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public NotInheritable Class DetailTitres
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        KryptonGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
        Btn_Fermer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Btn_Annuler = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Btn_Enregistrer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        dGrid_Titres = New GallaTor.Winforms.Krypton.Controls.DataGridView()
        dBindTitres = New BindingSource(components)
        Col_Tiers = New DataGridViewTextBoxColumn()
        Col_Nom = New DataGridViewTextBoxColumn()
        Col_TotalTtc = New DataGridViewTextBoxColumn()
        Col_NumeroTitre = New DataGridViewTextBoxColumn()
        Col_DateTitre = New DataGridViewTextBoxColumn()
        Col_AnneeTitre = New DataGridViewTextBoxColumn()
        CType(KryptonGroup1, ComponentModel.ISupportInitialize).BeginInit()
        CType(KryptonGroup1.Panel, ComponentModel.ISupportInitialize).BeginInit()
        KryptonGroup1.Panel.SuspendLayout()
        KryptonGroup1.SuspendLayout()
        CType(dGrid_Titres, ComponentModel.ISupportInitialize).BeginInit()
        CType(dBindTitres, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' KryptonGroup1
        ' 
        KryptonGroup1.Dock = DockStyle.Fill
        KryptonGroup1.Name = "KryptonGroup1"
        KryptonGroup1.Panel.Controls.Add(dGrid_Titres)
        KryptonGroup1.Panel.Controls.Add(Btn_Enregistrer)
        KryptonGroup1.Panel.Controls.Add(Btn_Annuler)
        KryptonGroup1.Panel.Controls.Add(Btn_Fermer)
        KryptonGroup1.TabIndex = 0
        ' 
        ' dGrid_Titres
        ' 
        dGrid_Titres.AllowUserToAddRows = False
        dGrid_Titres.AllowUserToDeleteRows = False
        dGrid_Titres.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        dGrid_Titres.AutoGenerateColumns = False
        dGrid_Titres.Columns.AddRange(New DataGridViewColumn() {Col_Tiers, Col_Nom, Col_TotalTtc, Col_NumeroTitre, Col_DateTitre, Col_AnneeTitre})
        dGrid_Titres.DataSource = dBindTitres
        dGrid_Titres.Location = New Point(6, 6)
        dGrid_Titres.Name = "dGrid_Titres"
        dGrid_Titres.RowHeadersVisible = False
        dGrid_Titres.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        dGrid_Titres.Size = New Size(760, 380)
        dGrid_Titres.TabIndex = 0
        ' 
        ' Col_Tiers
        ' 
        Col_Tiers.DataPropertyName = "IdentifiantTiers"
        Col_Tiers.HeaderText = "N° tiers"
        Col_Tiers.Name = "Col_Tiers"
        Col_Tiers.ReadOnly = True
        Col_Tiers.Width = 110
        ' 
        ' Col_Nom
        ' 
        Col_Nom.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        Col_Nom.DataPropertyName = "DenominationTiers"
        Col_Nom.HeaderText = "Nom"
        Col_Nom.Name = "Col_Nom"
        Col_Nom.ReadOnly = True
        ' 
        ' Col_TotalTtc
        ' 
        Col_TotalTtc.DataPropertyName = "LibelleTotalTtc"
        Col_TotalTtc.HeaderText = "Total TTC"
        Col_TotalTtc.Name = "Col_TotalTtc"
        Col_TotalTtc.ReadOnly = True
        Col_TotalTtc.Width = 90
        ' 
        ' Col_NumeroTitre
        ' 
        Col_NumeroTitre.DataPropertyName = "LibelleNumeroTitre"
        Col_NumeroTitre.HeaderText = "N° titre"
        Col_NumeroTitre.Name = "Col_NumeroTitre"
        Col_NumeroTitre.Width = 90
        ' 
        ' Col_DateTitre
        ' 
        Col_DateTitre.DataPropertyName = "DateTitreNullable"
        Col_DateTitre.DefaultCellStyle.Format = "d"
        Col_DateTitre.HeaderText = "Date du titre"
        Col_DateTitre.Name = "Col_DateTitre"
        Col_DateTitre.Width = 90
        ' 
        ' Col_AnneeTitre
        ' 
        Col_AnneeTitre.DataPropertyName = "CodeAnneeTitre"
        Col_AnneeTitre.HeaderText = "Année"
        Col_AnneeTitre.Name = "Col_AnneeTitre"
        Col_AnneeTitre.Width = 60
        ' 
        ' Btn_Enregistrer
        ' 
        Btn_Enregistrer.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Btn_Enregistrer.Location = New Point(446, 394)
        Btn_Enregistrer.Name = "Btn_Enregistrer"
        Btn_Enregistrer.Size = New Size(100, 28)
        Btn_Enregistrer.TabIndex = 1
        Btn_Enregistrer.Values.Text = "Enregistrer"
        ' 
        ' Btn_Annuler
        ' 
        Btn_Annuler.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Btn_Annuler.Location = New Point(556, 394)
        Btn_Annuler.Name = "Btn_Annuler"
        Btn_Annuler.Size = New Size(100, 28)
        Btn_Annuler.TabIndex = 2
        Btn_Annuler.Values.Text = "Annuler"
        ' 
        ' Btn_Fermer
        ' 
        Btn_Fermer.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Btn_Fermer.Location = New Point(666, 394)
        Btn_Fermer.Name = "Btn_Fermer"
        Btn_Fermer.Size = New Size(100, 28)
        Btn_Fermer.TabIndex = 3
        Btn_Fermer.Values.Text = "Fermer"
        ' 
        ' DetailTitres
        ' 
        AutoScaleDimensions = New SizeF(6.0F, 13.0F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(776, 430)
        Controls.Add(KryptonGroup1)
        Name = "DetailTitres"
        ShowBanniere = True
        ShowStatusStrip = True
        Text = "Facturation - Détail des titres"
        CType(KryptonGroup1.Panel, ComponentModel.ISupportInitialize).EndInit()
        KryptonGroup1.Panel.ResumeLayout(False)
        CType(KryptonGroup1, ComponentModel.ISupportInitialize).EndInit()
        KryptonGroup1.ResumeLayout(False)
        CType(dGrid_Titres, ComponentModel.ISupportInitialize).EndInit()
        CType(dBindTitres, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)

    End Sub

    Private WithEvents KryptonGroup1 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents Btn_Fermer As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Btn_Annuler As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Btn_Enregistrer As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents dGrid_Titres As GallaTor.Winforms.Krypton.Controls.DataGridView
    Private WithEvents dBindTitres As BindingSource
    Private WithEvents Col_Tiers As DataGridViewTextBoxColumn
    Private WithEvents Col_Nom As DataGridViewTextBoxColumn
    Private WithEvents Col_TotalTtc As DataGridViewTextBoxColumn
    Private WithEvents Col_NumeroTitre As DataGridViewTextBoxColumn
    Private WithEvents Col_DateTitre As DataGridViewTextBoxColumn
    Private WithEvents Col_AnneeTitre As DataGridViewTextBoxColumn
End Class
End Namespace
