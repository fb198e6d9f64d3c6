Namespace Facturation.Winforms.Krypton.Forms.GestionCotisation
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public NotInheritable Class VerifCotisationMvtBovin
  Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

  'Form remplace la méthode Dispose pour nettoyer la liste des composants.
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing AndAlso components IsNot Nothing Then
      components.Dispose()
    End If
    MyBase.Dispose(disposing)
  End Sub

  Private components As System.ComponentModel.IContainer

  <System.Diagnostics.DebuggerStepThrough()>
  Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Me.KryptonGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
    Me.ctlAnnee = New GallaTor.Winforms.Krypton.Controls.AnneeSelector()
    Me.ctlOrganisme = New Lordaren.Winforms.Krypton.Controls.OrganismeSelector()
    Me.cmbEspece = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
    Me.cmbTypeCotisation = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
    Me.ckFactAnnule = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
    Me.ckFactMvt = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
    Me.ckMvtPapier = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
    Me.ckMvtElec = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
    Me.Btn_Rechercher = New ComponentFactory.Krypton.Toolkit.KryptonButton()
    Me.Btn_Fermer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
    Me.dGridCotisations = New GallaTor.Winforms.Krypton.Controls.DataGridView()
    Me.NumTiers = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.LibelleTypeFacture = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.col_AvecFactMouvements = New System.Windows.Forms.DataGridViewCheckBoxColumn()
    Me.col_NbMvtPapier = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.col_NbMvtElec = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.col_NbMvtIgnore = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.FactureAnnule = New System.Windows.Forms.DataGridViewCheckBoxColumn()
    Me.TotalTtc = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.dBindCotisations = New System.Windows.Forms.BindingSource(Me.components)
    CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.KryptonGroup1.Panel.SuspendLayout()
    Me.KryptonGroup1.SuspendLayout()
    CType(Me.dGridCotisations, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.dBindCotisations, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'KryptonGroup1
    '
    Me.KryptonGroup1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.KryptonGroup1.Location = New System.Drawing.Point(3, 26)
    Me.KryptonGroup1.Name = "KryptonGroup1"
    Me.KryptonGroup1.Panel.Controls.Add(Me.ctlOrganisme)
    Me.KryptonGroup1.Panel.Controls.Add(Me.ctlAnnee)
    Me.KryptonGroup1.Panel.Controls.Add(Me.cmbEspece)
    Me.KryptonGroup1.Panel.Controls.Add(Me.cmbTypeCotisation)
    Me.KryptonGroup1.Panel.Controls.Add(Me.ckFactAnnule)
    Me.KryptonGroup1.Panel.Controls.Add(Me.ckFactMvt)
    Me.KryptonGroup1.Panel.Controls.Add(Me.ckMvtPapier)
    Me.KryptonGroup1.Panel.Controls.Add(Me.ckMvtElec)
    Me.KryptonGroup1.Panel.Controls.Add(Me.Btn_Rechercher)
    Me.KryptonGroup1.Size = New System.Drawing.Size(790, 84)
    Me.KryptonGroup1.TabIndex = 0
    '
    'ctlOrganisme
    '
    Me.ctlOrganisme.LoadMode = Lordaren.Winforms.Krypton.Controls.CtlOrganismeLoadMode.UtiliserContexteSecurite
    Me.ctlOrganisme.Location = New System.Drawing.Point(3, 5)
    Me.ctlOrganisme.Name = "ctlOrganisme"
    Me.ctlOrganisme.Size = New System.Drawing.Size(330, 20)
    Me.ctlOrganisme.TabIndex = 0
    '
    'ctlAnnee
    '
    Me.ctlAnnee.Location = New System.Drawing.Point(340, 5)
    Me.ctlAnnee.Name = "ctlAnnee"
    Me.ctlAnnee.Size = New System.Drawing.Size(166, 20)
    Me.ctlAnnee.TabIndex = 1
    Me.ctlAnnee.Titre = "Campagne"
    '
    'cmbEspece
    '
    Me.cmbEspece.Location = New System.Drawing.Point(3, 31)
    Me.cmbEspece.Name = "cmbEspece"
    Me.cmbEspece.Size = New System.Drawing.Size(220, 18)
    Me.cmbEspece.TabIndex = 2
    Me.cmbEspece.Titre = "Espèce"
    '
    'cmbTypeCotisation
    '
    Me.cmbTypeCotisation.Location = New System.Drawing.Point(230, 31)
    Me.cmbTypeCotisation.Name = "cmbTypeCotisation"
    Me.cmbTypeCotisation.Size = New System.Drawing.Size(450, 18)
    Me.cmbTypeCotisation.TabIndex = 3
    Me.cmbTypeCotisation.Titre = "Type de cotisation"
    '
    'ckFactAnnule
    '
    Me.ckFactAnnule.CheckState = System.Windows.Forms.CheckState.Indeterminate
    Me.ckFactAnnule.Location = New System.Drawing.Point(3, 57)
    Me.ckFactAnnule.Name = "ckFactAnnule"
    Me.ckFactAnnule.Size = New System.Drawing.Size(150, 20)
    Me.ckFactAnnule.TabIndex = 4
    Me.ckFactAnnule.ThreeState = True
    Me.ckFactAnnule.Values.Text = "Cotisation annulée"
    '
    'ckFactMvt
    '
    Me.ckFactMvt.CheckState = System.Windows.Forms.CheckState.Indeterminate
    Me.ckFactMvt.Location = New System.Drawing.Point(160, 57)
    Me.ckFactMvt.Name = "ckFactMvt"
    Me.ckFactMvt.Size = New System.Drawing.Size(170, 20)
    Me.ckFactMvt.TabIndex = 5
    Me.ckFactMvt.ThreeState = True
    Me.ckFactMvt.Values.Text = "Facturation des mouvements"
    '
    'ckMvtPapier
    '
    Me.ckMvtPapier.CheckState = System.Windows.Forms.CheckState.Indeterminate
    Me.ckMvtPapier.Location = New System.Drawing.Point(340, 57)
    Me.ckMvtPapier.Name = "ckMvtPapier"
    Me.ckMvtPapier.Size = New System.Drawing.Size(140, 20)
    Me.ckMvtPapier.TabIndex = 6
    Me.ckMvtPapier.ThreeState = True
    Me.ckMvtPapier.Values.Text = "Mouvements papier"
    '
    'ckMvtElec
    '
    Me.ckMvtElec.CheckState = System.Windows.Forms.CheckState.Indeterminate
    Me.ckMvtElec.Location = New System.Drawing.Point(490, 57)
    Me.ckMvtElec.Name = "ckMvtElec"
    Me.ckMvtElec.Size = New System.Drawing.Size(170, 20)
    Me.ckMvtElec.TabIndex = 7
    Me.ckMvtElec.ThreeState = True
    Me.ckMvtElec.Values.Text = "Mouvements électroniques"
    '
    'Btn_Rechercher
    '
    Me.Btn_Rechercher.Location = New System.Drawing.Point(690, 27)
    Me.Btn_Rechercher.Name = "Btn_Rechercher"
    Me.Btn_Rechercher.Size = New System.Drawing.Size(90, 26)
    Me.Btn_Rechercher.TabIndex = 8
    Me.Btn_Rechercher.Values.Text = "Rechercher"
    '
    'Btn_Fermer
    '
    Me.Btn_Fermer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Btn_Fermer.Location = New System.Drawing.Point(723, 440)
    Me.Btn_Fermer.Name = "Btn_Fermer"
    Me.Btn_Fermer.Size = New System.Drawing.Size(70, 26)
    Me.Btn_Fermer.TabIndex = 2
    Me.Btn_Fermer.Values.Text = "Fermer"
    '
    'dGridCotisations
    '
    Me.dGridCotisations.AllowUserToAddRows = False
    Me.dGridCotisations.AllowUserToDeleteRows = False
    Me.dGridCotisations.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
        Or System.Windows.Forms.AnchorStyles.Left) _
        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.dGridCotisations.AutoGenerateColumns = False
    Me.dGridCotisations.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.NumTiers, Me.LibelleTypeFacture, Me.col_AvecFactMouvements, Me.col_NbMvtPapier, Me.col_NbMvtElec, Me.col_NbMvtIgnore, Me.FactureAnnule, Me.TotalTtc})
    Me.dGridCotisations.DataSource = Me.dBindCotisations
    Me.dGridCotisations.Location = New System.Drawing.Point(3, 114)
    Me.dGridCotisations.MultiSelect = False
    Me.dGridCotisations.Name = "dGridCotisations"
    Me.dGridCotisations.ReadOnly = True
    Me.dGridCotisations.RowHeadersWidth = 20
    Me.dGridCotisations.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
    Me.dGridCotisations.Size = New System.Drawing.Size(790, 320)
    Me.dGridCotisations.TabIndex = 1
    '
    'NumTiers
    '
    Me.NumTiers.DataPropertyName = "IdentifiantTiers"
    Me.NumTiers.HeaderText = "N° Tiers"
    Me.NumTiers.Name = "NumTiers"
    Me.NumTiers.ReadOnly = True
    '
    'LibelleTypeFacture
    '
    Me.LibelleTypeFacture.DataPropertyName = "LibelleTypeFacture"
    Me.LibelleTypeFacture.HeaderText = "Type"
    Me.LibelleTypeFacture.Name = "LibelleTypeFacture"
    Me.LibelleTypeFacture.ReadOnly = True
    '
    'col_AvecFactMouvements
    '
    Me.col_AvecFactMouvements.DataPropertyName = "AvecFactMouvements"
    Me.col_AvecFactMouvements.HeaderText = "Fact. mvts"
    Me.col_AvecFactMouvements.Name = "col_AvecFactMouvements"
    Me.col_AvecFactMouvements.ReadOnly = True
    '
    'col_NbMvtPapier
    '
    Me.col_NbMvtPapier.DataPropertyName = "NombreMouvementPapier"
    Me.col_NbMvtPapier.HeaderText = "Nb mvts papier"
    Me.col_NbMvtPapier.Name = "col_NbMvtPapier"
    Me.col_NbMvtPapier.ReadOnly = True
    '
    'col_NbMvtElec
    '
    Me.col_NbMvtElec.DataPropertyName = "NombreMouvementElectronique"
    Me.col_NbMvtElec.HeaderText = "Nb mvts élec."
    Me.col_NbMvtElec.Name = "col_NbMvtElec"
    Me.col_NbMvtElec.ReadOnly = True
    '
    'col_NbMvtIgnore
    '
    Me.col_NbMvtIgnore.DataPropertyName = "NombreMouvementIgnore"
    Me.col_NbMvtIgnore.HeaderText = "Nb mvts ignorés"
    Me.col_NbMvtIgnore.Name = "col_NbMvtIgnore"
    Me.col_NbMvtIgnore.ReadOnly = True
    '
    'FactureAnnule
    '
    Me.FactureAnnule.DataPropertyName = "FactureAnnule"
    Me.FactureAnnule.HeaderText = "Annulé"
    Me.FactureAnnule.Name = "FactureAnnule"
    Me.FactureAnnule.ReadOnly = True
    '
    'TotalTtc
    '
    Me.TotalTtc.DataPropertyName = "TotalTtc"
    Me.TotalTtc.HeaderText = "TTC"
    Me.TotalTtc.Name = "TotalTtc"
    Me.TotalTtc.ReadOnly = True
    '
    'VerifCotisationMvtBovin
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(796, 492)
    Me.Controls.Add(Me.dGridCotisations)
    Me.Controls.Add(Me.Btn_Fermer)
    Me.Controls.Add(Me.KryptonGroup1)
    Me.Name = "VerifCotisationMvtBovin"
    Me.Text = "Facturation - Cotisations - Vérification sur mouvements bovins"
    Me.Controls.SetChildIndex(Me.KryptonGroup1, 0)
    Me.Controls.SetChildIndex(Me.Btn_Fermer, 0)
    Me.Controls.SetChildIndex(Me.dGridCotisations, 0)
    CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).EndInit()
    Me.KryptonGroup1.Panel.ResumeLayout(False)
    CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).EndInit()
    Me.KryptonGroup1.ResumeLayout(False)
    CType(Me.dGridCotisations, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.dBindCotisations, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents KryptonGroup1 As ComponentFactory.Krypton.Toolkit.KryptonGroup
  Friend WithEvents ctlAnnee As GallaTor.Winforms.Krypton.Controls.AnneeSelector
  Friend WithEvents ctlOrganisme As Lordaren.Winforms.Krypton.Controls.OrganismeSelector
  Friend WithEvents cmbEspece As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
  Friend WithEvents cmbTypeCotisation As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
  Friend WithEvents ckFactAnnule As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
  Friend WithEvents ckFactMvt As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
  Friend WithEvents ckMvtPapier As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
  Friend WithEvents ckMvtElec As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
  Friend WithEvents Btn_Rechercher As ComponentFactory.Krypton.Toolkit.KryptonButton
  Friend WithEvents Btn_Fermer As ComponentFactory.Krypton.Toolkit.KryptonButton
  Friend WithEvents dGridCotisations As GallaTor.Winforms.Krypton.Controls.DataGridView
  Friend WithEvents NumTiers As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents LibelleTypeFacture As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents col_AvecFactMouvements As System.Windows.Forms.DataGridViewCheckBoxColumn
  Friend WithEvents col_NbMvtPapier As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents col_NbMvtElec As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents col_NbMvtIgnore As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents FactureAnnule As System.Windows.Forms.DataGridViewCheckBoxColumn
  Friend WithEvents TotalTtc As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents dBindCotisations As System.Windows.Forms.BindingSource
End Class
End Namespace
