Imports GallaTor.Winforms.Krypton

Namespace Forms.Commandes
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public NotInheritable Class DetailCommandes
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Component requis par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut êter modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DetailCommandes))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Btn_Fermer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        dGrid_Commandes = New GallaTor.Winforms.Krypton.Controls.DataGridView()
        dBindCommandes = New System.Windows.Forms.BindingSource(components)
        Btn_EditComFabr = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Btn_EditAllRecu = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        KryptonGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
        KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        MultiSel_Liste = New GallaTor.Winforms.Krypton.Controls.MultiSelect()
        Col_Selected = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Col_NumCheptel = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Col_Nom = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Col_Commune = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Col_LibelleAnnee = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Col_LibelleNumeroCommande = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Col_LibelleTypeCommande = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Col_TotalTtc = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Col_CommandeValidee = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Col_LibelleTypeFacture = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Col_DateEditionRecu = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Col_DateEditBcFabricant = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Col_NbCarnets = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Col_AvecBouclesR97OC = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.dGrid_Commandes, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dBindCommandes, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonGroup1.Panel.SuspendLayout()
        Me.KryptonGroup1.SuspendLayout()
        CType(Me.MultiSel_Liste, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Btn_Fermer
        '
        Me.Btn_Fermer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Fermer.Location = New System.Drawing.Point(664, 415)
        Me.Btn_Fermer.Name = "Btn_Fermer"
        Me.Btn_Fermer.Size = New System.Drawing.Size(78, 25)
        Me.Btn_Fermer.TabIndex = 3
        Me.Btn_Fermer.Values.Image = CType(resources.GetObject("Btn_Fermer.Values.Image"), System.Drawing.Image)
        Me.Btn_Fermer.Values.Text = "Fermer"
        '
        'dGrid_Commandes
        '
        Me.dGrid_Commandes.AllowUserToAddRows = False
        Me.dGrid_Commandes.AllowUserToDeleteRows = False
        Me.dGrid_Commandes.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(198, Byte), Integer))
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.White
        Me.dGrid_Commandes.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dGrid_Commandes.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dGrid_Commandes.AutoGenerateColumns = False
        Me.dGrid_Commandes.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dGrid_Commandes.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_Selected, Me.Col_NumCheptel, Me.Col_Nom, Me.Col_Commune, Me.Col_LibelleAnnee, Me.Col_LibelleNumeroCommande, Me.Col_LibelleTypeCommande, Me.Col_TotalTtc, Me.Col_CommandeValidee, Me.Col_LibelleTypeFacture, Me.Col_DateEditionRecu, Me.Col_DateEditBcFabricant, Me.Col_NbCarnets, Me.Col_AvecBouclesR97OC})
        Me.dGrid_Commandes.DataSource = Me.dBindCommandes
        Me.dGrid_Commandes.DisableContextMenu = False
        Me.dGrid_Commandes.DisableTopLeftMenu = False
        Me.dGrid_Commandes.Location = New System.Drawing.Point(3, 33)
        Me.dGrid_Commandes.Name = "dGrid_Commandes"
        Me.dGrid_Commandes.RowHeadersWidth = 20
        Me.dGrid_Commandes.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dGrid_Commandes.Size = New System.Drawing.Size(729, 248)
        Me.dGrid_Commandes.TabIndex = 20
        '
        'dBindCommandes
        '
        Me.dBindCommandes.AllowNew = False
        Me.dBindCommandes.DataSource = GetType(Lordaren.Facturation.Objets.Commande)
        '
        'Btn_EditComFabr
        '
        Me.Btn_EditComFabr.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Btn_EditComFabr.Location = New System.Drawing.Point(347, 287)
        Me.Btn_EditComFabr.Name = "Btn_EditComFabr"
        Me.Btn_EditComFabr.Size = New System.Drawing.Size(255, 25)
        Me.Btn_EditComFabr.TabIndex = 12
        Me.Btn_EditComFabr.Values.Image = CType(resources.GetObject("Btn_EditComFabr.Values.Image"), System.Drawing.Image)
        Me.Btn_EditComFabr.Values.Text = "Editer les commandes fabricant en attente"
        '
        'Btn_EditAllRecu
        '
        Me.Btn_EditAllRecu.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Btn_EditAllRecu.Location = New System.Drawing.Point(59, 287)
        Me.Btn_EditAllRecu.Name = "Btn_EditAllRecu"
        Me.Btn_EditAllRecu.Size = New System.Drawing.Size(282, 25)
        Me.Btn_EditAllRecu.TabIndex = 11
        Me.Btn_EditAllRecu.Values.Image = CType(resources.GetObject("Btn_EditAllRecu.Values.Image"), System.Drawing.Image)
        Me.Btn_EditAllRecu.Values.Text = "Editer tous les reçus des commandes en attente"
        '
        'KryptonGroup1
        '
        Me.KryptonGroup1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.KryptonGroup1.Location = New System.Drawing.Point(7, 84)
        Me.KryptonGroup1.Name = "KryptonGroup1"
        '
        'KryptonGroup1.Panel
        '
        Me.KryptonGroup1.Panel.Controls.Add(Me.KryptonLabel1)
        Me.KryptonGroup1.Panel.Controls.Add(Me.MultiSel_Liste)
        Me.KryptonGroup1.Panel.Controls.Add(Me.dGrid_Commandes)
        Me.KryptonGroup1.Panel.Controls.Add(Me.Btn_EditAllRecu)
        Me.KryptonGroup1.Panel.Controls.Add(Me.Btn_EditComFabr)
        Me.KryptonGroup1.Size = New System.Drawing.Size(741, 326)
        Me.KryptonGroup1.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.KryptonGroup1.StateCommon.Border.Rounding = 7
        Me.KryptonGroup1.TabIndex = 8
        '
        'KryptonLabel1
        '
        Me.KryptonLabel1.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
        Me.KryptonLabel1.Location = New System.Drawing.Point(2, 3)
        Me.KryptonLabel1.Name = "KryptonLabel1"
        Me.KryptonLabel1.Size = New System.Drawing.Size(188, 24)
        Me.KryptonLabel1.TabIndex = 22
        Me.KryptonLabel1.Values.Text = "Liste des commandes"
        '
        'MultiSel_Liste
        '
        Me.MultiSel_Liste.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.MultiSel_Liste.Location = New System.Drawing.Point(3, 287)
        Me.MultiSel_Liste.MaximumSize = New System.Drawing.Size(50, 25)
        Me.MultiSel_Liste.MinimumSize = New System.Drawing.Size(50, 25)
        Me.MultiSel_Liste.Name = "MultiSel_Liste"
        Me.MultiSel_Liste.Size = New System.Drawing.Size(50, 25)
        Me.MultiSel_Liste.TabIndex = 21
        '
        'Col_Selected
        '
        Me.Col_Selected.DataPropertyName = "Selected"
        Me.Col_Selected.FillWeight = 20.0!
        Me.Col_Selected.Frozen = True
        Me.Col_Selected.HeaderText = "*"
        Me.Col_Selected.Name = "Col_Selected"
        Me.Col_Selected.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_Selected.Width = 20
        '
        'Col_NumCheptel
        '
        Me.Col_NumCheptel.DataPropertyName = "IdentifiantTiers"
        Me.Col_NumCheptel.FillWeight = 60.0!
        Me.Col_NumCheptel.Frozen = True
        Me.Col_NumCheptel.HeaderText = "Tiers"
        Me.Col_NumCheptel.Name = "Col_NumCheptel"
        Me.Col_NumCheptel.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_NumCheptel.Width = 60
        '
        'Col_Nom
        '
        Me.Col_Nom.DataPropertyName = "DenominationTiers"
        Me.Col_Nom.FillWeight = 190.0!
        Me.Col_Nom.Frozen = True
        Me.Col_Nom.HeaderText = "Nom"
        Me.Col_Nom.Name = "Col_Nom"
        Me.Col_Nom.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_Nom.Width = 190
        '
        'Col_Commune
        '
        Me.Col_Commune.DataPropertyName = "CommuneTiers"
        Me.Col_Commune.Frozen = True
        Me.Col_Commune.HeaderText = "Commune"
        Me.Col_Commune.Name = "Col_Commune"
        Me.Col_Commune.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        '
        'Col_LibelleAnnee
        '
        Me.Col_LibelleAnnee.DataPropertyName = "LibelleAnnee"
        Me.Col_LibelleAnnee.FillWeight = 40.0!
        Me.Col_LibelleAnnee.Frozen = True
        Me.Col_LibelleAnnee.HeaderText = "An."
        Me.Col_LibelleAnnee.Name = "Col_LibelleAnnee"
        Me.Col_LibelleAnnee.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_LibelleAnnee.Width = 40
        '
        'Col_LibelleNumeroCommande
        '
        Me.Col_LibelleNumeroCommande.DataPropertyName = "LibelleNumeroCommande"
        Me.Col_LibelleNumeroCommande.FillWeight = 50.0!
        Me.Col_LibelleNumeroCommande.Frozen = True
        Me.Col_LibelleNumeroCommande.HeaderText = "N°"
        Me.Col_LibelleNumeroCommande.Name = "Col_LibelleNumeroCommande"
        Me.Col_LibelleNumeroCommande.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_LibelleNumeroCommande.Width = 50
        '
        'Col_LibelleTypeCommande
        '
        Me.Col_LibelleTypeCommande.DataPropertyName = "LibelleTypePrestation"
        Me.Col_LibelleTypeCommande.FillWeight = 170.0!
        Me.Col_LibelleTypeCommande.HeaderText = "Type de commande"
        Me.Col_LibelleTypeCommande.Name = "Col_LibelleTypeCommande"
        Me.Col_LibelleTypeCommande.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_LibelleTypeCommande.Width = 170
        '
        'Col_TotalTtc
        '
        Me.Col_TotalTtc.DataPropertyName = "TotalTtc"
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle7.Format = "C2"
        Me.Col_TotalTtc.DefaultCellStyle = DataGridViewCellStyle7
        Me.Col_TotalTtc.FillWeight = 80.0!
        Me.Col_TotalTtc.HeaderText = "Tot. TTC"
        Me.Col_TotalTtc.Name = "Col_TotalTtc"
        Me.Col_TotalTtc.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_TotalTtc.Width = 80
        '
        'Col_CommandeValidee
        '
        Me.Col_CommandeValidee.DataPropertyName = "CommandeValidee"
        Me.Col_CommandeValidee.FillWeight = 30.0!
        Me.Col_CommandeValidee.HeaderText = "Val."
        Me.Col_CommandeValidee.Name = "Col_CommandeValidee"
        Me.Col_CommandeValidee.ToolTipText = "Commande validée"
        Me.Col_CommandeValidee.Width = 30
        '
        'Col_LibelleTypeFacture
        '
        Me.Col_LibelleTypeFacture.DataPropertyName = "LibelleTypeFacture"
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Col_LibelleTypeFacture.DefaultCellStyle = DataGridViewCellStyle2
        Me.Col_LibelleTypeFacture.FillWeight = 85.0!
        Me.Col_LibelleTypeFacture.HeaderText = "Type Fact."
        Me.Col_LibelleTypeFacture.Name = "Col_LibelleTypeFacture"
        Me.Col_LibelleTypeFacture.Width = 85
        '
        'Col_DateEditionRecu
        '
        Me.Col_DateEditionRecu.DataPropertyName = "LibelleDateEditionRecu"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Col_DateEditionRecu.DefaultCellStyle = DataGridViewCellStyle3
        Me.Col_DateEditionRecu.HeaderText = "Dt. Edit. Recu"
        Me.Col_DateEditionRecu.Name = "Col_DateEditionRecu"
        '
        'Col_DateEditBcFabricant
        '
        Me.Col_DateEditBcFabricant.DataPropertyName = "LibelleDateEditionBonFabricant"
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Col_DateEditBcFabricant.DefaultCellStyle = DataGridViewCellStyle4
        Me.Col_DateEditBcFabricant.FillWeight = 120.0!
        Me.Col_DateEditBcFabricant.HeaderText = "Dt. Edit. Bon Fab."
        Me.Col_DateEditBcFabricant.Name = "Col_DateEditBcFabricant"
        Me.Col_DateEditBcFabricant.ReadOnly = True
        Me.Col_DateEditBcFabricant.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_DateEditBcFabricant.Width = 120
        '
        'Col_NbCarnets
        '
        Me.Col_NbCarnets.DataPropertyName = "LibelleNombreCarnets"
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Col_NbCarnets.DefaultCellStyle = DataGridViewCellStyle5
        Me.Col_NbCarnets.FillWeight = 60.0!
        Me.Col_NbCarnets.HeaderText = "Carnets"
        Me.Col_NbCarnets.Name = "Col_NbCarnets"
        Me.Col_NbCarnets.ReadOnly = True
        Me.Col_NbCarnets.Width = 60
        '
        'Col_AvecBouclesR97OC
        '
        Me.Col_AvecBouclesR97OC.DataPropertyName = "LibelleAvecBouclesR97OC"
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Col_AvecBouclesR97OC.DefaultCellStyle = DataGridViewCellStyle6
        Me.Col_AvecBouclesR97OC.FillWeight = 50.0!
        Me.Col_AvecBouclesR97OC.HeaderText = "R97"
        Me.Col_AvecBouclesR97OC.Name = "Col_AvecBouclesR97OC"
        Me.Col_AvecBouclesR97OC.ReadOnly = True
        Me.Col_AvecBouclesR97OC.ToolTipText = "Présence de boucles ovines/caprines R97"
        Me.Col_AvecBouclesR97OC.Width = 50
        '
        'DetailCommandes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BanniereImage = CType(resources.GetObject("$this.BanniereImage"), System.Drawing.Image)
        Me.BanniereTexte = "Cette fenêtre vous permet de visualiser les commandes rattachées {0}."
        Me.BanniereTitre = "Liste des commandes rattachées  {0}."
        Me.ClientSize = New System.Drawing.Size(755, 465)
        Me.Controls.Add(Me.KryptonGroup1)
        Me.Controls.Add(Me.Btn_Fermer)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(763, 499)
        Me.Name = "DetailCommandes"
        Me.ShowBanniere = True
        Me.ShowStatusStrip = True
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Détail des commandes"
        Me.Controls.SetChildIndex(Me.Btn_Fermer, 0)
        Me.Controls.SetChildIndex(Me.KryptonGroup1, 0)
        CType(Me.dGrid_Commandes, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dBindCommandes, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup1.Panel.ResumeLayout(False)
        Me.KryptonGroup1.Panel.PerformLayout()
        CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup1.ResumeLayout(False)
        CType(Me.MultiSel_Liste, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private WithEvents Btn_Fermer As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents dGrid_Commandes As GallaTor.Winforms.Krypton.Controls.DataGridView
    Private WithEvents Btn_EditComFabr As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Btn_EditAllRecu As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents dBindCommandes As System.Windows.Forms.BindingSource
    Private WithEvents KryptonGroup1 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents MultiSel_Liste As GallaTor.Winforms.Krypton.Controls.MultiSelect
    Private WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents Col_Selected As System.Windows.Forms.DataGridViewCheckBoxColumn
    Private WithEvents Col_NumCheptel As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents Col_Nom As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents Col_Commune As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents Col_LibelleAnnee As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents Col_LibelleNumeroCommande As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents Col_LibelleTypeCommande As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents Col_TotalTtc As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents Col_CommandeValidee As System.Windows.Forms.DataGridViewCheckBoxColumn
    Private WithEvents Col_LibelleTypeFacture As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents Col_DateEditionRecu As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents Col_DateEditBcFabricant As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents Col_NbCarnets As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents Col_AvecBouclesR97OC As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
End Namespace
