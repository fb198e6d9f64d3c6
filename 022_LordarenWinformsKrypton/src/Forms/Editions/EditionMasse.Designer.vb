Namespace Forms.Editions
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditionMasse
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EditionMasse))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.ctlOrganisme = New Lordaren.Winforms.Krypton.Controls.OrganismeSelector
        Me.cmbDocument = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox
        Me.txtNumMaxElev = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox
        Me.Pan_ElevageTypeCheptel = New ComponentFactory.Krypton.Toolkit.KryptonPanel
        Me.Lbl_CatElev = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.ckElevCPLV = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox
        Me.ckElevHCP = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox
        Me.ckElevCPV = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox
        Me.ckElevCPL = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox
        Me.btnPrint = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.ckSuiviReponse = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox
        Me.Grid_Eleveur = New GallaTor.Winforms.Krypton.Controls.DataGridView
        Me.Col_Selected = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.Col_NumTiers = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Col_Nom = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Col_Commune = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dBind_Elements = New System.Windows.Forms.BindingSource(Me.components)
        Me.GrpboxListe = New ComponentFactory.Krypton.Toolkit.KryptonGroup
        Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.btnFermer = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.MultiSel_Liste = New GallaTor.Winforms.Krypton.Controls.MultiSelect
        Me.btnRechercher = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.GrpboxSelection = New ComponentFactory.Krypton.Toolkit.KryptonGroup
        Me.ctlDepartement = New Lordaren.Winforms.Krypton.Controls.DepartementSelector
        Me.ctlAnnee = New GallaTor.Winforms.Krypton.Controls.AnneeSelector
        CType(Me.ctlOrganisme, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbDocument, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtNumMaxElev, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pan_ElevageTypeCheptel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Pan_ElevageTypeCheptel.SuspendLayout()
        CType(Me.Grid_Eleveur, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dBind_Elements, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GrpboxListe, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GrpboxListe.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GrpboxListe.Panel.SuspendLayout()
        Me.GrpboxListe.SuspendLayout()
        CType(Me.MultiSel_Liste, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GrpboxSelection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GrpboxSelection.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GrpboxSelection.Panel.SuspendLayout()
        Me.GrpboxSelection.SuspendLayout()
        CType(Me.ctlDepartement, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ctlAnnee, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ctlOrganisme
        '
        Me.ctlOrganisme.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
        Me.ctlOrganisme.Comptabilite = Nothing
        Me.ctlOrganisme.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlOrganisme.LoadMode = Lordaren.Winforms.Krypton.Controls.CtlOrganismeLoadMode.UtiliserContexteSecurite
        Me.ctlOrganisme.Location = New System.Drawing.Point(3, 10)
        Me.ctlOrganisme.MinimumSize = New System.Drawing.Size(103, 20)
        Me.ctlOrganisme.Name = "ctlOrganisme"
        Me.ctlOrganisme.Organisme = Nothing
        Me.ctlOrganisme.Size = New System.Drawing.Size(140, 20)
        Me.ctlOrganisme.TabIndex = 0
        '
        'cmbDocument
        '
        Me.cmbDocument.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbDocument.BackColor = System.Drawing.Color.White
        Me.cmbDocument.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
        Me.cmbDocument.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbDocument.Location = New System.Drawing.Point(12, 63)
        Me.cmbDocument.Name = "cmbDocument"
        Me.cmbDocument.Size = New System.Drawing.Size(634, 18)
        Me.cmbDocument.TabIndex = 8
        Me.cmbDocument.Titre = "Courrier"
        '
        'txtNumMaxElev
        '
        Me.txtNumMaxElev.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
        Me.txtNumMaxElev.ContentBackColor = System.Drawing.Color.Empty
        Me.txtNumMaxElev.ErrorContentBackColor = System.Drawing.Color.LightSalmon
        Me.txtNumMaxElev.ErrorTextColor = System.Drawing.Color.Red
        Me.txtNumMaxElev.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.txtNumMaxElev.LabelText = "Nb max."
        Me.txtNumMaxElev.Location = New System.Drawing.Point(247, 10)
        Me.txtNumMaxElev.Margin = New System.Windows.Forms.Padding(0)
        Me.txtNumMaxElev.MaximumValue = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.txtNumMaxElev.MaxLength = 4
        Me.txtNumMaxElev.MinimumValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtNumMaxElev.Name = "txtNumMaxElev"
        Me.txtNumMaxElev.Size = New System.Drawing.Size(92, 20)
        Me.txtNumMaxElev.TabIndex = 3
        Me.txtNumMaxElev.TextColor = System.Drawing.Color.Empty
        Me.txtNumMaxElev.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Pan_ElevageTypeCheptel
        '
        Me.Pan_ElevageTypeCheptel.Controls.Add(Me.Lbl_CatElev)
        Me.Pan_ElevageTypeCheptel.Controls.Add(Me.ckElevCPLV)
        Me.Pan_ElevageTypeCheptel.Controls.Add(Me.ckElevHCP)
        Me.Pan_ElevageTypeCheptel.Controls.Add(Me.ckElevCPV)
        Me.Pan_ElevageTypeCheptel.Controls.Add(Me.ckElevCPL)
        Me.Pan_ElevageTypeCheptel.Location = New System.Drawing.Point(463, 10)
        Me.Pan_ElevageTypeCheptel.Name = "Pan_ElevageTypeCheptel"
        Me.Pan_ElevageTypeCheptel.PanelBackStyle = CType(19, ComponentFactory.Krypton.Toolkit.PaletteBackStyle)
        Me.Pan_ElevageTypeCheptel.Size = New System.Drawing.Size(283, 23)
        Me.Pan_ElevageTypeCheptel.TabIndex = 6
        '
        'Lbl_CatElev
        '
        Me.Lbl_CatElev.Location = New System.Drawing.Point(3, 3)
        Me.Lbl_CatElev.Name = "Lbl_CatElev"
        Me.Lbl_CatElev.Size = New System.Drawing.Size(66, 16)
        Me.Lbl_CatElev.TabIndex = 0
        Me.Lbl_CatElev.Values.Text = "Catégorie :"
        '
        'ckElevCPLV
        '
        Me.ckElevCPLV.Checked = True
        Me.ckElevCPLV.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckElevCPLV.Location = New System.Drawing.Point(228, 3)
        Me.ckElevCPLV.Name = "ckElevCPLV"
        Me.ckElevCPLV.Size = New System.Drawing.Size(53, 16)
        Me.ckElevCPLV.TabIndex = 4
        Me.ckElevCPLV.Values.Text = "CPLV"
        '
        'ckElevHCP
        '
        Me.ckElevHCP.Checked = True
        Me.ckElevHCP.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckElevHCP.Location = New System.Drawing.Point(69, 3)
        Me.ckElevHCP.Name = "ckElevHCP"
        Me.ckElevHCP.Size = New System.Drawing.Size(47, 16)
        Me.ckElevHCP.TabIndex = 1
        Me.ckElevHCP.Values.Text = "HCP"
        '
        'ckElevCPV
        '
        Me.ckElevCPV.Checked = True
        Me.ckElevCPV.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckElevCPV.Location = New System.Drawing.Point(175, 3)
        Me.ckElevCPV.Name = "ckElevCPV"
        Me.ckElevCPV.Size = New System.Drawing.Size(46, 16)
        Me.ckElevCPV.TabIndex = 3
        Me.ckElevCPV.Values.Text = "CPV"
        '
        'ckElevCPL
        '
        Me.ckElevCPL.Checked = True
        Me.ckElevCPL.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckElevCPL.Location = New System.Drawing.Point(123, 3)
        Me.ckElevCPL.Name = "ckElevCPL"
        Me.ckElevCPL.Size = New System.Drawing.Size(45, 16)
        Me.ckElevCPL.TabIndex = 2
        Me.ckElevCPL.Values.Text = "CPL"
        '
        'btnPrint
        '
        Me.btnPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPrint.Location = New System.Drawing.Point(544, 313)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(108, 25)
        Me.btnPrint.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.btnPrint.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.btnPrint.TabIndex = 4
        Me.btnPrint.Values.Image = CType(resources.GetObject("Btn_Print.Values.Image"), System.Drawing.Image)
        Me.btnPrint.Values.Text = "Lancer l'édition"
        '
        'ckSuiviReponse
        '
        Me.ckSuiviReponse.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ckSuiviReponse.Location = New System.Drawing.Point(77, 317)
        Me.ckSuiviReponse.Name = "ckSuiviReponse"
        Me.ckSuiviReponse.Size = New System.Drawing.Size(422, 16)
        Me.ckSuiviReponse.TabIndex = 3
        Me.ckSuiviReponse.Values.Text = "Assurer le suivi des éléments de cette édition qui supportent cette fonctionnalité" & _
            Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'Grid_Eleveur
        '
        Me.Grid_Eleveur.AllowUserToAddRows = False
        Me.Grid_Eleveur.AllowUserToDeleteRows = False
        Me.Grid_Eleveur.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(198, Byte), Integer))
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.White
        Me.Grid_Eleveur.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.Grid_Eleveur.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Grid_Eleveur.AutoGenerateColumns = False
        Me.Grid_Eleveur.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_Selected, Me.Col_NumTiers, Me.Col_Nom, Me.Col_Commune})
        Me.Grid_Eleveur.DataSource = Me.dBind_Elements
        Me.Grid_Eleveur.DisableContextMenu = False
        Me.Grid_Eleveur.DisableTopLeftMenu = False
        Me.Grid_Eleveur.Location = New System.Drawing.Point(3, 46)
        Me.Grid_Eleveur.MultiSelect = False
        Me.Grid_Eleveur.Name = "Grid_Eleveur"
        Me.Grid_Eleveur.RowHeadersVisible = False
        Me.Grid_Eleveur.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.Grid_Eleveur.Size = New System.Drawing.Size(740, 255)
        Me.Grid_Eleveur.TabIndex = 1
        '
        'Col_Selected
        '
        Me.Col_Selected.DataPropertyName = "Selected"
        Me.Col_Selected.FillWeight = 20.0!
        Me.Col_Selected.HeaderText = "*"
        Me.Col_Selected.Name = "Col_Selected"
        Me.Col_Selected.Width = 20
        '
        'Col_NumTiers
        '
        Me.Col_NumTiers.DataPropertyName = "IdentifiantTiers"
        Me.Col_NumTiers.HeaderText = "N° tiers"
        Me.Col_NumTiers.Name = "Col_NumTiers"
        Me.Col_NumTiers.ReadOnly = True
        '
        'Col_Nom
        '
        Me.Col_Nom.DataPropertyName = "DenominationTiers"
        Me.Col_Nom.FillWeight = 210.0!
        Me.Col_Nom.HeaderText = "Nom"
        Me.Col_Nom.Name = "Col_Nom"
        Me.Col_Nom.ReadOnly = True
        Me.Col_Nom.Width = 210
        '
        'Col_Commune
        '
        Me.Col_Commune.DataPropertyName = "CommuneTiers"
        Me.Col_Commune.FillWeight = 180.0!
        Me.Col_Commune.HeaderText = "Commune"
        Me.Col_Commune.Name = "Col_Commune"
        Me.Col_Commune.ReadOnly = True
        Me.Col_Commune.Width = 180
        '
        'dBind_Elements
        '
        Me.dBind_Elements.DataSource = GetType(GallaTor.UI.Core.ITiersInformation)
        '
        'GrpboxListe
        '
        Me.GrpboxListe.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GrpboxListe.Location = New System.Drawing.Point(12, 109)
        Me.GrpboxListe.Name = "GrpboxListe"
        '
        'GrpboxListe.Panel
        '
        Me.GrpboxListe.Panel.Controls.Add(Me.KryptonLabel1)
        Me.GrpboxListe.Panel.Controls.Add(Me.btnFermer)
        Me.GrpboxListe.Panel.Controls.Add(Me.btnPrint)
        Me.GrpboxListe.Panel.Controls.Add(Me.MultiSel_Liste)
        Me.GrpboxListe.Panel.Controls.Add(Me.ckSuiviReponse)
        Me.GrpboxListe.Panel.Controls.Add(Me.Grid_Eleveur)
        Me.GrpboxListe.Size = New System.Drawing.Size(755, 356)
        Me.GrpboxListe.StateCommon.Border.DrawBorders = CType(((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.All), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.GrpboxListe.StateCommon.Border.Rounding = 7
        Me.GrpboxListe.TabIndex = 1
        '
        'KryptonLabel1
        '
        Me.KryptonLabel1.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
        Me.KryptonLabel1.Location = New System.Drawing.Point(3, 9)
        Me.KryptonLabel1.Name = "KryptonLabel1"
        Me.KryptonLabel1.Size = New System.Drawing.Size(229, 24)
        Me.KryptonLabel1.TabIndex = 0
        Me.KryptonLabel1.Values.Text = "Liste des éléments à éditer"
        '
        'btnFermer
        '
        Me.btnFermer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFermer.Location = New System.Drawing.Point(667, 313)
        Me.btnFermer.Name = "btnFermer"
        Me.btnFermer.Size = New System.Drawing.Size(76, 25)
        Me.btnFermer.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.btnFermer.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.btnFermer.TabIndex = 5
        Me.btnFermer.Values.Image = CType(resources.GetObject("Btn_Fermer.Values.Image"), System.Drawing.Image)
        Me.btnFermer.Values.Text = "Fermer"
        '
        'MultiSel_Liste
        '
        Me.MultiSel_Liste.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.MultiSel_Liste.Location = New System.Drawing.Point(12, 313)
        Me.MultiSel_Liste.MaximumSize = New System.Drawing.Size(50, 27)
        Me.MultiSel_Liste.MinimumSize = New System.Drawing.Size(50, 27)
        Me.MultiSel_Liste.Name = "MultiSel_Liste"
        Me.MultiSel_Liste.Size = New System.Drawing.Size(50, 27)
        Me.MultiSel_Liste.TabIndex = 2
        '
        'btnRechercher
        '
        Me.btnRechercher.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRechercher.Location = New System.Drawing.Point(654, 61)
        Me.btnRechercher.Name = "btnRechercher"
        Me.btnRechercher.Size = New System.Drawing.Size(92, 25)
        Me.btnRechercher.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.btnRechercher.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.btnRechercher.TabIndex = 9
        Me.btnRechercher.Values.Image = CType(resources.GetObject("Btn_Rechercher.Values.Image"), System.Drawing.Image)
        Me.btnRechercher.Values.Text = "Rechercher"
        '
        'GrpboxSelection
        '
        Me.GrpboxSelection.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GrpboxSelection.Location = New System.Drawing.Point(12, 4)
        Me.GrpboxSelection.Name = "GrpboxSelection"
        '
        'GrpboxSelection.Panel
        '
        Me.GrpboxSelection.Panel.Controls.Add(Me.ctlDepartement)
        Me.GrpboxSelection.Panel.Controls.Add(Me.ctlAnnee)
        Me.GrpboxSelection.Panel.Controls.Add(Me.ctlOrganisme)
        Me.GrpboxSelection.Panel.Controls.Add(Me.cmbDocument)
        Me.GrpboxSelection.Panel.Controls.Add(Me.Pan_ElevageTypeCheptel)
        Me.GrpboxSelection.Panel.Controls.Add(Me.btnRechercher)
        Me.GrpboxSelection.Panel.Controls.Add(Me.txtNumMaxElev)
        Me.GrpboxSelection.Size = New System.Drawing.Size(755, 99)
        Me.GrpboxSelection.StateCommon.Border.DrawBorders = CType(((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.All), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.GrpboxSelection.StateCommon.Border.Rounding = 7
        Me.GrpboxSelection.TabIndex = 0
        '
        'ctlDepartement
        '
        Me.ctlDepartement.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
        Me.ctlDepartement.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlDepartement.Location = New System.Drawing.Point(342, 11)
        Me.ctlDepartement.Name = "ctlDepartement"
        Me.ctlDepartement.Size = New System.Drawing.Size(120, 18)
        Me.ctlDepartement.TabIndex = 10
        Me.ctlDepartement.Titre = "Dept."
        '
        'ctlAnnee
        '
        Me.ctlAnnee.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Opaque
        Me.ctlAnnee.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlAnnee.Location = New System.Drawing.Point(143, 11)
        Me.ctlAnnee.Name = "ctlAnnee"
        Me.ctlAnnee.Size = New System.Drawing.Size(97, 18)
        Me.ctlAnnee.TabIndex = 1
        '
        'EditionMasse
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(779, 490)
        Me.Controls.Add(Me.GrpboxSelection)
        Me.Controls.Add(Me.GrpboxListe)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(700, 522)
        Me.Name = "EditionMasse"
        Me.ShowStatusStrip = True
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Editions IPG - Edition de masse"
        Me.Controls.SetChildIndex(Me.GrpboxListe, 0)
        Me.Controls.SetChildIndex(Me.GrpboxSelection, 0)
        CType(Me.ctlOrganisme, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbDocument, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtNumMaxElev, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pan_ElevageTypeCheptel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Pan_ElevageTypeCheptel.ResumeLayout(False)
        Me.Pan_ElevageTypeCheptel.PerformLayout()
        CType(Me.Grid_Eleveur, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dBind_Elements, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GrpboxListe.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GrpboxListe.Panel.ResumeLayout(False)
        Me.GrpboxListe.Panel.PerformLayout()
        CType(Me.GrpboxListe, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GrpboxListe.ResumeLayout(False)
        CType(Me.MultiSel_Liste, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GrpboxSelection.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GrpboxSelection.Panel.ResumeLayout(False)
        CType(Me.GrpboxSelection, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GrpboxSelection.ResumeLayout(False)
        CType(Me.ctlDepartement, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ctlAnnee, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtNumMaxElev As GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox
    Friend WithEvents cmbDocument As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
    Friend WithEvents Grid_Eleveur As GallaTor.Winforms.Krypton.Controls.DataGridView
    Friend WithEvents Lbl_CatElev As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents ckElevCPLV As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents ckElevCPV As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents ckElevCPL As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents ckElevHCP As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents Pan_ElevageTypeCheptel As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Friend WithEvents dBind_Elements As System.Windows.Forms.BindingSource
    Friend WithEvents ckSuiviReponse As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents btnPrint As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents MultiSel_Liste As GallaTor.Winforms.Krypton.Controls.MultiSelect
    Friend WithEvents btnRechercher As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents btnFermer As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents ctlOrganisme As Lordaren.Winforms.Krypton.Controls.OrganismeSelector
    Friend WithEvents ctlAnnee As GallaTor.Winforms.Krypton.Controls.AnneeSelector
    Friend WithEvents ctlDepartement As Lordaren.Winforms.Krypton.Controls.DepartementSelector
    Protected Friend WithEvents GrpboxListe As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Friend WithEvents Col_Selected As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Col_NumTiers As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_Nom As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_Commune As System.Windows.Forms.DataGridViewTextBoxColumn
    Protected Friend WithEvents GrpboxSelection As ComponentFactory.Krypton.Toolkit.KryptonGroup
End Class
End Namespace
