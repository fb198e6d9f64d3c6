Namespace Forms.Compta
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public NotInheritable Class DetailOldAFacturer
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

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(DetailOldAFacturer))
        Dim DataGridViewCellStyle1 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As DataGridViewCellStyle = New DataGridViewCellStyle()
        KryptonGroup2 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
        Btn_Fermer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        dGridPrestations = New GallaTor.Winforms.Krypton.Controls.DataGridView()
        dBindPrestNbToFact = New BindingSource(components)
        lbl_TitreListeElements = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        dBind_TiersSelected = New BindingSource(components)
        dBind_Tiers = New BindingSource(components)
        Col_Annee = New DataGridViewTextBoxColumn()
        Col_Libelle = New DataGridViewTextBoxColumn()
        Col_NbFactures = New DataGridViewTextBoxColumn()
        Col_LibelleTypeFacture = New DataGridViewTextBoxColumn()
        CType(KryptonGroup2, ComponentModel.ISupportInitialize).BeginInit()
        CType(KryptonGroup2.Panel, ComponentModel.ISupportInitialize).BeginInit()
        KryptonGroup2.Panel.SuspendLayout()
        KryptonGroup2.SuspendLayout()
        CType(dGridPrestations, ComponentModel.ISupportInitialize).BeginInit()
        CType(dBindPrestNbToFact, ComponentModel.ISupportInitialize).BeginInit()
        CType(dBind_TiersSelected, ComponentModel.ISupportInitialize).BeginInit()
        CType(dBind_Tiers, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' KryptonGroup2
        ' 
        KryptonGroup2.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        KryptonGroup2.Location = New Point(3, 86)
        KryptonGroup2.Name = "KryptonGroup2"
        ' 
        ' KryptonGroup2.Panel
        ' 
        KryptonGroup2.Panel.Controls.Add(Btn_Fermer)
        KryptonGroup2.Panel.Controls.Add(dGridPrestations)
        KryptonGroup2.Panel.Controls.Add(lbl_TitreListeElements)
        KryptonGroup2.Size = New Size(477, 250)
        KryptonGroup2.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        KryptonGroup2.StateCommon.Border.Rounding = 7
        KryptonGroup2.TabIndex = 3
        ' 
        ' Btn_Fermer
        ' 
        Btn_Fermer.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Btn_Fermer.Location = New Point(396, 213)
        Btn_Fermer.Name = "Btn_Fermer"
        Btn_Fermer.Size = New Size(70, 25)
        Btn_Fermer.TabIndex = 8
        Btn_Fermer.Values.Image = CType(resources.GetObject("Btn_Fermer.Values.Image"), Image)
        Btn_Fermer.Values.Text = "Fermer"
        ' 
        ' dGridPrestations
        ' 
        dGridPrestations.AllowUserToAddRows = False
        dGridPrestations.AllowUserToDeleteRows = False
        dGridPrestations.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = Color.White
        DataGridViewCellStyle1.SelectionBackColor = Color.FromArgb(CByte(49), CByte(105), CByte(198))
        DataGridViewCellStyle1.SelectionForeColor = Color.White
        dGridPrestations.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        dGridPrestations.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        dGridPrestations.AutoGenerateColumns = False
        dGridPrestations.Columns.AddRange(New DataGridViewColumn() {Col_Annee, Col_Libelle, Col_NbFactures, Col_LibelleTypeFacture})
        dGridPrestations.DataSource = dBindPrestNbToFact
        dGridPrestations.DisableContextMenu = False
        dGridPrestations.DisableTopLeftMenu = False
        dGridPrestations.Location = New Point(6, 33)
        dGridPrestations.MultiSelect = False
        dGridPrestations.Name = "dGridPrestations"
        dGridPrestations.RowHeadersWidth = 20
        dGridPrestations.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        dGridPrestations.Size = New Size(460, 174)
        dGridPrestations.TabIndex = 7
        ' 
        ' dBindPrestNbToFact
        ' 
        dBindPrestNbToFact.DataSource = GetType(Objets.AttenteFacturation)
        ' 
        ' lbl_TitreListeElements
        ' 
        lbl_TitreListeElements.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
        lbl_TitreListeElements.Location = New Point(3, 3)
        lbl_TitreListeElements.Name = "lbl_TitreListeElements"
        lbl_TitreListeElements.Size = New Size(366, 24)
        lbl_TitreListeElements.TabIndex = 6
        lbl_TitreListeElements.Values.Text = "Liste des factures à faire antérieures à 2014"
        ' 
        ' dBind_TiersSelected
        ' 
        dBind_TiersSelected.DataSource = GetType(InterServices.Objets.Tiers)
        ' 
        ' dBind_Tiers
        ' 
        dBind_Tiers.AllowNew = False
        dBind_Tiers.DataSource = GetType(InterServices.Objets.Tiers)
        ' 
        ' Col_Annee
        ' 
        Col_Annee.DataPropertyName = "Annee"
        DataGridViewCellStyle2.Alignment = DataGridViewContentAlignment.MiddleCenter
        Col_Annee.DefaultCellStyle = DataGridViewCellStyle2
        Col_Annee.HeaderText = "Annee"
        Col_Annee.Name = "Col_Annee"
        Col_Annee.ReadOnly = True
        Col_Annee.Resizable = DataGridViewTriState.[False]
        ' 
        ' Col_Libelle
        ' 
        Col_Libelle.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        Col_Libelle.DataPropertyName = "LibellePrestation"
        DataGridViewCellStyle3.Alignment = DataGridViewContentAlignment.MiddleCenter
        Col_Libelle.DefaultCellStyle = DataGridViewCellStyle3
        Col_Libelle.FillWeight = 300F
        Col_Libelle.HeaderText = "Type de prestation"
        Col_Libelle.Name = "Col_Libelle"
        Col_Libelle.ReadOnly = True
        Col_Libelle.Width = 124
        ' 
        ' Col_NbFactures
        ' 
        Col_NbFactures.DataPropertyName = "NombreFacturesUnselected"
        DataGridViewCellStyle4.Alignment = DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle4.Font = New Font("Microsoft Sans Serif", 9.75F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        Col_NbFactures.DefaultCellStyle = DataGridViewCellStyle4
        Col_NbFactures.HeaderText = "Nb. à facturer"
        Col_NbFactures.Name = "Col_NbFactures"
        Col_NbFactures.ReadOnly = True
        Col_NbFactures.Resizable = DataGridViewTriState.[False]
        ' 
        ' Col_LibelleTypeFacture
        ' 
        Col_LibelleTypeFacture.DataPropertyName = "LibelleTypeFacture"
        DataGridViewCellStyle5.Alignment = DataGridViewContentAlignment.MiddleCenter
        Col_LibelleTypeFacture.DefaultCellStyle = DataGridViewCellStyle5
        Col_LibelleTypeFacture.HeaderText = "Type"
        Col_LibelleTypeFacture.Name = "Col_LibelleTypeFacture"
        Col_LibelleTypeFacture.ReadOnly = True
        Col_LibelleTypeFacture.Resizable = DataGridViewTriState.[False]
        ' 
        ' DetailOldAFacturer
        ' 
        AutoScaleDimensions = New SizeF(6F, 14F)
        AutoScaleMode = AutoScaleMode.Font
        BanniereImage = CType(resources.GetObject("$this.BanniereImage"), Image)
        BanniereTexte = "Cette fenêtre liste les élements restants à facturer sur les anné" & "es antérieures à l'année sélectionnée."
        BanniereTitre = "Liste des anciens éléments restants à facturer"
        ClientSize = New Size(484, 365)
        Controls.Add(KryptonGroup2)
        Cursor = Cursors.Default
        Icon = CType(resources.GetObject("$this.Icon"), Icon)
        MinimumSize = New Size(500, 300)
        Name = "DetailOldAFacturer"
        ShowBanniere = True
        ShowStatusStrip = True
        SizeGripStyle = SizeGripStyle.[Show]
        StartPosition = FormStartPosition.CenterParent
        Text = "Détail des factures antérieures à 2014"
        Controls.SetChildIndex(KryptonGroup2, 0)
        CType(KryptonGroup2.Panel, ComponentModel.ISupportInitialize).EndInit()
        KryptonGroup2.Panel.ResumeLayout(False)
        KryptonGroup2.Panel.PerformLayout()
        CType(KryptonGroup2, ComponentModel.ISupportInitialize).EndInit()
        KryptonGroup2.ResumeLayout(False)
        CType(dGridPrestations, ComponentModel.ISupportInitialize).EndInit()
        CType(dBindPrestNbToFact, ComponentModel.ISupportInitialize).EndInit()
        CType(dBind_TiersSelected, ComponentModel.ISupportInitialize).EndInit()
        CType(dBind_Tiers, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Private WithEvents dBind_Tiers As BindingSource
    Private WithEvents Col_DtEmission As DataGridViewTextBoxColumn
    Private WithEvents dBind_TiersSelected As BindingSource
    Private WithEvents KryptonGroup2 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents lbl_TitreListeElements As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents dBindPrestNbToFact As BindingSource
    Private WithEvents dGridPrestations As GallaTor.Winforms.Krypton.Controls.DataGridView
    Private WithEvents Btn_Fermer As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Col_Annee As DataGridViewTextBoxColumn
    Private WithEvents Col_Libelle As DataGridViewTextBoxColumn
    Private WithEvents Col_NbFactures As DataGridViewTextBoxColumn
    Private WithEvents Col_LibelleTypeFacture As DataGridViewTextBoxColumn
End Class
End Namespace
