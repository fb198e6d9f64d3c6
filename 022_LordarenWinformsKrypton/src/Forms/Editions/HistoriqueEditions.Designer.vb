Namespace Forms.Editions
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public NotInheritable Class HistoriqueEditions
	Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

	'Descripteur de composant remplace la méthode Dispose pour nettoyer la liste des composants.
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
		Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(HistoriqueEditions))
		Me.dGrid_Editions = New GallaTor.Winforms.Krypton.Controls.DataGridView()
		Me.Col_Suivi = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.Col_DtHeEdition = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.Col_CdOrganisme = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.Col_Annee = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.Col_Libelle = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.Col_LblTypeEdition = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.Col_LblRelance = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.Col_CdReponse = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.dBind_Editions = New System.Windows.Forms.BindingSource(Me.components)
		Me.SelectionTiers = New Lordaren.Winforms.Krypton.Controls.ExtendedTiersSelector()
		Me.KryptonGroup2 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
		Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
		Me.Btn_Supprimer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
		Me.Btn_Fermer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
		Me.Btn_Reedition = New ComponentFactory.Krypton.Toolkit.KryptonButton()
		CType(Me.dGrid_Editions, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.dBind_Editions, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.KryptonGroup2.Panel.SuspendLayout()
		Me.KryptonGroup2.SuspendLayout()
		Me.SuspendLayout()
		'
		'dGrid_Editions
		'
		Me.dGrid_Editions.AllowUserToAddRows = False
		Me.dGrid_Editions.AllowUserToDeleteRows = False
		Me.dGrid_Editions.AllowUserToResizeRows = False
		DataGridViewCellStyle1.BackColor = System.Drawing.Color.White
		DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(198, Byte), Integer))
		DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.White
		Me.dGrid_Editions.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
		Me.dGrid_Editions.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.dGrid_Editions.AutoGenerateColumns = False
		Me.dGrid_Editions.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_Suivi, Me.Col_DtHeEdition, Me.Col_CdOrganisme, Me.Col_Annee, Me.Col_Libelle, Me.Col_LblTypeEdition, Me.Col_LblRelance, Me.Col_CdReponse})
		Me.dGrid_Editions.DataSource = Me.dBind_Editions
		Me.dGrid_Editions.Location = New System.Drawing.Point(10, 33)
		Me.dGrid_Editions.MultiSelect = False
		Me.dGrid_Editions.Name = "dGrid_Editions"
		Me.dGrid_Editions.ReadOnly = True
		Me.dGrid_Editions.RowHeadersVisible = False
		Me.dGrid_Editions.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
		Me.dGrid_Editions.Size = New System.Drawing.Size(713, 223)
		Me.dGrid_Editions.TabIndex = 1
		'
		'Col_Suivi
		'
		Me.Col_Suivi.DataPropertyName = "LibelleSuivi"
		DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
		Me.Col_Suivi.DefaultCellStyle = DataGridViewCellStyle2
		Me.Col_Suivi.FillWeight = 140.0!
		Me.Col_Suivi.HeaderText = "Etat du suivi"
		Me.Col_Suivi.Name = "Col_Suivi"
		Me.Col_Suivi.ReadOnly = True
		Me.Col_Suivi.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
		Me.Col_Suivi.Width = 140
		'
		'Col_DtHeEdition
		'
		Me.Col_DtHeEdition.DataPropertyName = "DateHeureEdition"
		DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
		Me.Col_DtHeEdition.DefaultCellStyle = DataGridViewCellStyle3
		Me.Col_DtHeEdition.HeaderText = "Date/Heure"
		Me.Col_DtHeEdition.Name = "Col_DtHeEdition"
		Me.Col_DtHeEdition.ReadOnly = True
		'
		'Col_CdOrganisme
		'
		Me.Col_CdOrganisme.DataPropertyName = "CodeOrganisme"
		DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
		Me.Col_CdOrganisme.DefaultCellStyle = DataGridViewCellStyle4
		Me.Col_CdOrganisme.FillWeight = 50.0!
		Me.Col_CdOrganisme.HeaderText = "Org."
		Me.Col_CdOrganisme.Name = "Col_CdOrganisme"
		Me.Col_CdOrganisme.ReadOnly = True
		Me.Col_CdOrganisme.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
		Me.Col_CdOrganisme.Width = 50
		'
		'Col_Annee
		'
		Me.Col_Annee.DataPropertyName = "AnneeNotation4Chiffes"
		DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
		Me.Col_Annee.DefaultCellStyle = DataGridViewCellStyle5
		Me.Col_Annee.FillWeight = 50.0!
		Me.Col_Annee.HeaderText = "Annee"
		Me.Col_Annee.Name = "Col_Annee"
		Me.Col_Annee.ReadOnly = True
		Me.Col_Annee.Width = 50
		'
		'Col_Libelle
		'
		Me.Col_Libelle.DataPropertyName = "ModeleTitre"
		DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
		Me.Col_Libelle.DefaultCellStyle = DataGridViewCellStyle6
		Me.Col_Libelle.FillWeight = 190.0!
		Me.Col_Libelle.HeaderText = "Type d'édition"
		Me.Col_Libelle.Name = "Col_Libelle"
		Me.Col_Libelle.ReadOnly = True
		Me.Col_Libelle.Width = 190
		'
		'Col_LblTypeEdition
		'
		Me.Col_LblTypeEdition.DataPropertyName = "LibelleTypeEdition"
		DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
		Me.Col_LblTypeEdition.DefaultCellStyle = DataGridViewCellStyle7
		Me.Col_LblTypeEdition.FillWeight = 80.0!
		Me.Col_LblTypeEdition.HeaderText = "Mode sel."
		Me.Col_LblTypeEdition.Name = "Col_LblTypeEdition"
		Me.Col_LblTypeEdition.ReadOnly = True
		Me.Col_LblTypeEdition.Width = 80
		'
		'Col_LblRelance
		'
		Me.Col_LblRelance.DataPropertyName = "LibelleRelance"
		DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
		Me.Col_LblRelance.DefaultCellStyle = DataGridViewCellStyle8
		Me.Col_LblRelance.FillWeight = 80.0!
		Me.Col_LblRelance.HeaderText = "Type édit."
		Me.Col_LblRelance.Name = "Col_LblRelance"
		Me.Col_LblRelance.ReadOnly = True
		Me.Col_LblRelance.Width = 80
		'
		'Col_CdReponse
		'
		Me.Col_CdReponse.DataPropertyName = "CodeReponse"
		Me.Col_CdReponse.HeaderText = "CdReponse"
		Me.Col_CdReponse.Name = "Col_CdReponse"
		Me.Col_CdReponse.ReadOnly = True
		Me.Col_CdReponse.Visible = False
		'
		'dBind_Editions
		'
		Me.dBind_Editions.DataSource = GetType(GallaTor.Objets.Editions.BaseEditHistoView)
		'
		'SelectionTiers
		'
		Me.SelectionTiers.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.SelectionTiers.AutoLoadTiers = False
		Me.SelectionTiers.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Form
		Me.SelectionTiers.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.SelectionTiers.Location = New System.Drawing.Point(10, 6)
		Me.SelectionTiers.MaximumSize = New System.Drawing.Size(10000, 155)
		Me.SelectionTiers.MinimumSize = New System.Drawing.Size(741, 155)
		Me.SelectionTiers.Name = "SelectionTiers"
		Me.SelectionTiers.Size = New System.Drawing.Size(741, 155)
		Me.SelectionTiers.TabIndex = 0
		'
		'KryptonGroup2
		'
		Me.KryptonGroup2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.KryptonGroup2.Location = New System.Drawing.Point(10, 167)
		Me.KryptonGroup2.Name = "KryptonGroup2"
		'
		'KryptonGroup2.Panel
		'
		Me.KryptonGroup2.Panel.Controls.Add(Me.dGrid_Editions)
		Me.KryptonGroup2.Panel.Controls.Add(Me.KryptonLabel1)
		Me.KryptonGroup2.Panel.Controls.Add(Me.Btn_Supprimer)
		Me.KryptonGroup2.Panel.Controls.Add(Me.Btn_Fermer)
		Me.KryptonGroup2.Panel.Controls.Add(Me.Btn_Reedition)
		Me.KryptonGroup2.Size = New System.Drawing.Size(741, 303)
		Me.KryptonGroup2.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
					Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
					Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
		Me.KryptonGroup2.StateCommon.Border.Rounding = 7
		Me.KryptonGroup2.TabIndex = 1
		'
		'KryptonLabel1
		'
		Me.KryptonLabel1.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
		Me.KryptonLabel1.Location = New System.Drawing.Point(3, 3)
		Me.KryptonLabel1.Name = "KryptonLabel1"
		Me.KryptonLabel1.Size = New System.Drawing.Size(250, 29)
		Me.KryptonLabel1.TabIndex = 0
		Me.KryptonLabel1.Values.Text = "Liste des éditions d'un tiers"
		'
		'Btn_Supprimer
		'
		Me.Btn_Supprimer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.Btn_Supprimer.Location = New System.Drawing.Point(10, 262)
		Me.Btn_Supprimer.Name = "Btn_Supprimer"
		Me.Btn_Supprimer.Size = New System.Drawing.Size(168, 25)
		Me.Btn_Supprimer.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
		Me.Btn_Supprimer.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
		Me.Btn_Supprimer.TabIndex = 4
		Me.Btn_Supprimer.Values.Image = CType(resources.GetObject("Btn_Supprimer.Values.Image"), System.Drawing.Image)
		Me.Btn_Supprimer.Values.Text = "Supprimer cette édition"
		'
		'Btn_Fermer
		'
		Me.Btn_Fermer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Btn_Fermer.Location = New System.Drawing.Point(647, 262)
		Me.Btn_Fermer.Name = "Btn_Fermer"
		Me.Btn_Fermer.Size = New System.Drawing.Size(76, 25)
		Me.Btn_Fermer.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
		Me.Btn_Fermer.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
		Me.Btn_Fermer.TabIndex = 3
		Me.Btn_Fermer.Values.Image = CType(resources.GetObject("Btn_Fermer.Values.Image"), System.Drawing.Image)
		Me.Btn_Fermer.Values.Text = "Fermer"
		'
		'Btn_Reedition
		'
		Me.Btn_Reedition.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Btn_Reedition.Location = New System.Drawing.Point(470, 262)
		Me.Btn_Reedition.Name = "Btn_Reedition"
		Me.Btn_Reedition.Size = New System.Drawing.Size(171, 25)
		Me.Btn_Reedition.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
		Me.Btn_Reedition.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
		Me.Btn_Reedition.TabIndex = 2
		Me.Btn_Reedition.Values.Image = CType(resources.GetObject("Btn_Reedition.Values.Image"), System.Drawing.Image)
		Me.Btn_Reedition.Values.Text = "Réimprimer cette édition"
		'
		'HistoriqueEditions
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(758, 495)
		Me.Controls.Add(Me.KryptonGroup2)
		Me.Controls.Add(Me.SelectionTiers)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MinimumSize = New System.Drawing.Size(750, 470)
		Me.Name = "HistoriqueEditions"
		Me.ShowStatusStrip = True
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Editions IPG - Historique des éditions d'un cheptel"
		Me.Controls.SetChildIndex(Me.SelectionTiers, 0)
		Me.Controls.SetChildIndex(Me.KryptonGroup2, 0)
		CType(Me.dGrid_Editions, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.dBind_Editions, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).EndInit()
		Me.KryptonGroup2.Panel.ResumeLayout(False)
		Me.KryptonGroup2.Panel.PerformLayout()
		CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).EndInit()
		Me.KryptonGroup2.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents SelectionTiers As Lordaren.Winforms.Krypton.Controls.ExtendedTiersSelector
	Friend WithEvents dGrid_Editions As GallaTor.Winforms.Krypton.Controls.DataGridView
	Friend WithEvents dBind_Editions As System.Windows.Forms.BindingSource
	Friend WithEvents KryptonGroup2 As ComponentFactory.Krypton.Toolkit.KryptonGroup
	Friend WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
	Friend WithEvents Btn_Supprimer As ComponentFactory.Krypton.Toolkit.KryptonButton
	Friend WithEvents Btn_Fermer As ComponentFactory.Krypton.Toolkit.KryptonButton
	Friend WithEvents Btn_Reedition As ComponentFactory.Krypton.Toolkit.KryptonButton
	Friend WithEvents Col_Suivi As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents Col_DtHeEdition As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents Col_CdOrganisme As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents Col_Annee As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents Col_Libelle As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents Col_LblTypeEdition As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents Col_LblRelance As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents Col_CdReponse As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
End Namespace
