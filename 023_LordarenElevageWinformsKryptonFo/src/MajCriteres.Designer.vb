<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class MajCriteres
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        dBindListeCriteres = New BindingSource(components)
        dBindCritereMaj = New BindingSource(components)
        dGridCriteres = New GallaTor.Winforms.Krypton.Controls.DataGridView()
        colRace = New DataGridViewTextBoxColumn()
        colCategorie = New DataGridViewTextBoxColumn()
        colNumLact = New DataGridViewTextBoxColumn()
        colAgeMin = New DataGridViewTextBoxColumn()
        colAgeMax = New DataGridViewTextBoxColumn()
        colTBMin = New DataGridViewTextBoxColumn()
        colTAMin = New DataGridViewTextBoxColumn()
        colLaitMin = New DataGridViewTextBoxColumn()
        colAgeVelMin = New DataGridViewTextBoxColumn()
        colAgeVelMax = New DataGridViewTextBoxColumn()
        colLaitMeilleurCtl = New DataGridViewTextBoxColumn()
        colCommentaire = New DataGridViewTextBoxColumn()
        grpSaisie = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
        cmbRace = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
        cmbCategorie = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
        txtNumLactation = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
        txtAgeMinimum = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
        txtAgeMaximum = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
        txtTBMinimum = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
        txtTAMinimum = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
        txtLaitMinimum = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
        txtAgePremVelMinimum = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
        txtAgePremVelMaximum = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
        txtLaitMeilleurCtlMinimum = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
        txtCommentaire = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        btnNewCritere = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        btnAddCritere = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        btnModifCritere = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        btnSupprCritere = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        btnEffacerCritere = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Btn_Fermer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        CType(dBindListeCriteres, ComponentModel.ISupportInitialize).BeginInit()
        CType(dBindCritereMaj, ComponentModel.ISupportInitialize).BeginInit()
        CType(dGridCriteres, ComponentModel.ISupportInitialize).BeginInit()
        CType(grpSaisie, ComponentModel.ISupportInitialize).BeginInit()
        grpSaisie.SuspendLayout()
        SuspendLayout()
        ' 
        ' dBindListeCriteres
        ' 
        dBindListeCriteres.DataSource = GetType(Objets.ManifElevage.CritereParticipation)
        ' 
        ' dBindCritereMaj
        ' 
        dBindCritereMaj.DataSource = GetType(Objets.ManifElevage.CritereParticipation)
        ' 
        ' dGridCriteres
        ' 
        dGridCriteres.AllowUserToAddRows = False
        dGridCriteres.AllowUserToDeleteRows = False
        dGridCriteres.AllowUserToResizeRows = False
        dGridCriteres.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        dGridCriteres.AutoGenerateColumns = False
        dGridCriteres.Columns.AddRange(New DataGridViewColumn() {colRace, colCategorie, colNumLact, colAgeMin, colAgeMax, colTBMin, colTAMin, colLaitMin, colAgeVelMin, colAgeVelMax, colLaitMeilleurCtl, colCommentaire})
        dGridCriteres.DataSource = dBindListeCriteres
        dGridCriteres.Location = New Point(6, 6)
        dGridCriteres.Name = "dGridCriteres"
        dGridCriteres.ReadOnly = True
        dGridCriteres.RowHeadersWidth = 20
        dGridCriteres.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        dGridCriteres.Size = New Size(718, 200)
        dGridCriteres.TabIndex = 0
        ' 
        ' colRace
        ' 
        colRace.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        colRace.DataPropertyName = "RaceLibelleDetaille"
        colRace.HeaderText = "Race"
        colRace.Name = "colRace"
        colRace.ReadOnly = True
        ' 
        ' colCategorie
        ' 
        colCategorie.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        colCategorie.DataPropertyName = "LibelleCategorie"
        colCategorie.HeaderText = "Catégorie"
        colCategorie.Name = "colCategorie"
        colCategorie.ReadOnly = True
        ' 
        ' colNumLact
        ' 
        colNumLact.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        colNumLact.DataPropertyName = "LibelleNumeroLactation"
        colNumLact.HeaderText = "N° lact."
        colNumLact.Name = "colNumLact"
        colNumLact.ReadOnly = True
        ' 
        ' colAgeMin
        ' 
        colAgeMin.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        colAgeMin.DataPropertyName = "LibelleAgeMinimum"
        colAgeMin.HeaderText = "Âge min."
        colAgeMin.Name = "colAgeMin"
        colAgeMin.ReadOnly = True
        ' 
        ' colAgeMax
        ' 
        colAgeMax.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        colAgeMax.DataPropertyName = "LibelleAgeMaximum"
        colAgeMax.HeaderText = "Âge max."
        colAgeMax.Name = "colAgeMax"
        colAgeMax.ReadOnly = True
        ' 
        ' colTBMin
        ' 
        colTBMin.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        colTBMin.DataPropertyName = "LibelleTBMinimum"
        colTBMin.HeaderText = "TB min."
        colTBMin.Name = "colTBMin"
        colTBMin.ReadOnly = True
        ' 
        ' colTAMin
        ' 
        colTAMin.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        colTAMin.DataPropertyName = "LibelleTAMinimum"
        colTAMin.HeaderText = "TA min."
        colTAMin.Name = "colTAMin"
        colTAMin.ReadOnly = True
        ' 
        ' colLaitMin
        ' 
        colLaitMin.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        colLaitMin.DataPropertyName = "LibelleLaitMinimum"
        colLaitMin.HeaderText = "Lait min."
        colLaitMin.Name = "colLaitMin"
        colLaitMin.ReadOnly = True
        ' 
        ' colAgeVelMin
        ' 
        colAgeVelMin.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        colAgeVelMin.DataPropertyName = "LibelleAgePremierVelageMinimum"
        colAgeVelMin.HeaderText = "Âge 1er vêl. min."
        colAgeVelMin.Name = "colAgeVelMin"
        colAgeVelMin.ReadOnly = True
        ' 
        ' colAgeVelMax
        ' 
        colAgeVelMax.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        colAgeVelMax.DataPropertyName = "LibelleAgePremierVelageMaximum"
        colAgeVelMax.HeaderText = "Âge 1er vêl. max."
        colAgeVelMax.Name = "colAgeVelMax"
        colAgeVelMax.ReadOnly = True
        ' 
        ' colLaitMeilleurCtl
        ' 
        colLaitMeilleurCtl.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        colLaitMeilleurCtl.DataPropertyName = "LibelleLaitMeilleurControleMinimum"
        colLaitMeilleurCtl.HeaderText = "Lait meill. ctl. min."
        colLaitMeilleurCtl.Name = "colLaitMeilleurCtl"
        colLaitMeilleurCtl.ReadOnly = True
        ' 
        ' colCommentaire
        ' 
        colCommentaire.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        colCommentaire.DataPropertyName = "Commentaire"
        colCommentaire.HeaderText = "Commentaire"
        colCommentaire.Name = "colCommentaire"
        colCommentaire.ReadOnly = True
        ' 
        ' grpSaisie
        ' 
        grpSaisie.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        grpSaisie.Location = New Point(6, 212)
        grpSaisie.Name = "grpSaisie"
        grpSaisie.Panel.Controls.Add(cmbRace)
        grpSaisie.Panel.Controls.Add(cmbCategorie)
        grpSaisie.Panel.Controls.Add(txtNumLactation)
        grpSaisie.Panel.Controls.Add(txtAgeMinimum)
        grpSaisie.Panel.Controls.Add(txtAgeMaximum)
        grpSaisie.Panel.Controls.Add(txtTBMinimum)
        grpSaisie.Panel.Controls.Add(txtTAMinimum)
        grpSaisie.Panel.Controls.Add(txtLaitMinimum)
        grpSaisie.Panel.Controls.Add(txtAgePremVelMinimum)
        grpSaisie.Panel.Controls.Add(txtAgePremVelMaximum)
        grpSaisie.Panel.Controls.Add(txtLaitMeilleurCtlMinimum)
        grpSaisie.Panel.Controls.Add(txtCommentaire)
        grpSaisie.Size = New Size(718, 136)
        grpSaisie.TabIndex = 1
        ' 
        ' cmbRace
        ' 
        cmbRace.DataBindings.Add(New Binding("SelectedValue", dBindCritereMaj, "CodeRace", True))
        cmbRace.Location = New Point(6, 8)
        cmbRace.Name = "cmbRace"
        cmbRace.Size = New Size(230, 20)
        cmbRace.Titre = "Race"
        ' 
        ' cmbCategorie
        ' 
        cmbCategorie.DataBindings.Add(New Binding("SelectedValue", dBindCritereMaj, "CodeCategorie", True))
        cmbCategorie.Location = New Point(246, 8)
        cmbCategorie.Name = "cmbCategorie"
        cmbCategorie.Size = New Size(230, 20)
        cmbCategorie.Titre = "Catégorie"
        ' 
        ' txtNumLactation
        ' 
        txtNumLactation.DataBindings.Add(New Binding("Value", dBindCritereMaj, "NumeroLactation", True))
        txtNumLactation.LabelText = "N° lactation"
        txtNumLactation.Location = New Point(6, 36)
        txtNumLactation.MaximumDecimales = 0
        txtNumLactation.MaximumValue = New Decimal(New Integer() {99, 0, 0, 0})
        txtNumLactation.MinimumValue = New Decimal(New Integer() {0, 0, 0, 0})
        txtNumLactation.Name = "txtNumLactation"
        txtNumLactation.ShowZero = False
        txtNumLactation.Size = New Size(230, 20)
        ' 
        ' txtAgeMinimum
        ' 
        txtAgeMinimum.DataBindings.Add(New Binding("Value", dBindCritereMaj, "AgeMinimum", True))
        txtAgeMinimum.LabelText = "Âge minimum (mois)"
        txtAgeMinimum.Location = New Point(6, 60)
        txtAgeMinimum.MaximumDecimales = 0
        txtAgeMinimum.MaximumValue = New Decimal(New Integer() {999, 0, 0, 0})
        txtAgeMinimum.MinimumValue = New Decimal(New Integer() {0, 0, 0, 0})
        txtAgeMinimum.Name = "txtAgeMinimum"
        txtAgeMinimum.ShowZero = False
        txtAgeMinimum.Size = New Size(230, 20)
        ' 
        ' txtAgeMaximum
        ' 
        txtAgeMaximum.DataBindings.Add(New Binding("Value", dBindCritereMaj, "AgeMaximum", True))
        txtAgeMaximum.LabelText = "Âge maximum (mois)"
        txtAgeMaximum.Location = New Point(6, 84)
        txtAgeMaximum.MaximumDecimales = 0
        txtAgeMaximum.MaximumValue = New Decimal(New Integer() {999, 0, 0, 0})
        txtAgeMaximum.MinimumValue = New Decimal(New Integer() {0, 0, 0, 0})
        txtAgeMaximum.Name = "txtAgeMaximum"
        txtAgeMaximum.ShowZero = False
        txtAgeMaximum.Size = New Size(230, 20)
        ' 
        ' txtTBMinimum
        ' 
        txtTBMinimum.DataBindings.Add(New Binding("Value", dBindCritereMaj, "TBMinimum", True))
        txtTBMinimum.LabelText = "TB minimum"
        txtTBMinimum.Location = New Point(246, 36)
        txtTBMinimum.MaximumDecimales = 1
        txtTBMinimum.MaximumValue = New Decimal(New Integer() {999, 0, 0, 0})
        txtTBMinimum.MinimumValue = New Decimal(New Integer() {0, 0, 0, 0})
        txtTBMinimum.Name = "txtTBMinimum"
        txtTBMinimum.ShowZero = False
        txtTBMinimum.Size = New Size(230, 20)
        ' 
        ' txtTAMinimum
        ' 
        txtTAMinimum.DataBindings.Add(New Binding("Value", dBindCritereMaj, "TAMinimum", True))
        txtTAMinimum.LabelText = "TA minimum"
        txtTAMinimum.Location = New Point(246, 60)
        txtTAMinimum.MaximumDecimales = 1
        txtTAMinimum.MaximumValue = New Decimal(New Integer() {999, 0, 0, 0})
        txtTAMinimum.MinimumValue = New Decimal(New Integer() {0, 0, 0, 0})
        txtTAMinimum.Name = "txtTAMinimum"
        txtTAMinimum.ShowZero = False
        txtTAMinimum.Size = New Size(230, 20)
        ' 
        ' txtLaitMinimum
        ' 
        txtLaitMinimum.DataBindings.Add(New Binding("Value", dBindCritereMaj, "LaitMinimum", True))
        txtLaitMinimum.LabelText = "Lait minimum"
        txtLaitMinimum.Location = New Point(246, 84)
        txtLaitMinimum.MaximumDecimales = 0
        txtLaitMinimum.MaximumValue = New Decimal(New Integer() {99999, 0, 0, 0})
        txtLaitMinimum.MinimumValue = New Decimal(New Integer() {0, 0, 0, 0})
        txtLaitMinimum.Name = "txtLaitMinimum"
        txtLaitMinimum.ShowZero = False
        txtLaitMinimum.Size = New Size(230, 20)
        ' 
        ' txtAgePremVelMinimum
        ' 
        txtAgePremVelMinimum.DataBindings.Add(New Binding("Value", dBindCritereMaj, "AgePremierVelageMinimum", True))
        txtAgePremVelMinimum.LabelText = "Âge 1er vêlage min."
        txtAgePremVelMinimum.Location = New Point(486, 36)
        txtAgePremVelMinimum.MaximumDecimales = 0
        txtAgePremVelMinimum.MaximumValue = New Decimal(New Integer() {999, 0, 0, 0})
        txtAgePremVelMinimum.MinimumValue = New Decimal(New Integer() {0, 0, 0, 0})
        txtAgePremVelMinimum.Name = "txtAgePremVelMinimum"
        txtAgePremVelMinimum.ShowZero = False
        txtAgePremVelMinimum.Size = New Size(230, 20)
        ' 
        ' txtAgePremVelMaximum
        ' 
        txtAgePremVelMaximum.DataBindings.Add(New Binding("Value", dBindCritereMaj, "AgePremierVelageMaximum", True))
        txtAgePremVelMaximum.LabelText = "Âge 1er vêlage max."
        txtAgePremVelMaximum.Location = New Point(486, 60)
        txtAgePremVelMaximum.MaximumDecimales = 0
        txtAgePremVelMaximum.MaximumValue = New Decimal(New Integer() {999, 0, 0, 0})
        txtAgePremVelMaximum.MinimumValue = New Decimal(New Integer() {0, 0, 0, 0})
        txtAgePremVelMaximum.Name = "txtAgePremVelMaximum"
        txtAgePremVelMaximum.ShowZero = False
        txtAgePremVelMaximum.Size = New Size(230, 20)
        ' 
        ' txtLaitMeilleurCtlMinimum
        ' 
        txtLaitMeilleurCtlMinimum.DataBindings.Add(New Binding("Value", dBindCritereMaj, "LaitMeilleurControleMinimum", True))
        txtLaitMeilleurCtlMinimum.LabelText = "Lait meilleur ctl. min."
        txtLaitMeilleurCtlMinimum.Location = New Point(486, 84)
        txtLaitMeilleurCtlMinimum.MaximumDecimales = 1
        txtLaitMeilleurCtlMinimum.MaximumValue = New Decimal(New Integer() {999, 0, 0, 0})
        txtLaitMeilleurCtlMinimum.MinimumValue = New Decimal(New Integer() {0, 0, 0, 0})
        txtLaitMeilleurCtlMinimum.Name = "txtLaitMeilleurCtlMinimum"
        txtLaitMeilleurCtlMinimum.ShowZero = False
        txtLaitMeilleurCtlMinimum.Size = New Size(230, 20)
        ' 
        ' txtCommentaire
        ' 
        txtCommentaire.DataBindings.Add(New Binding("Text", dBindCritereMaj, "Commentaire", True))
        txtCommentaire.LabelText = "Commentaire"
        txtCommentaire.Location = New Point(6, 108)
        txtCommentaire.MaxLength = 255
        txtCommentaire.Name = "txtCommentaire"
        txtCommentaire.Size = New Size(710, 20)
        ' 
        ' btnNewCritere
        ' 
        btnNewCritere.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        btnNewCritere.Location = New Point(6, 354)
        btnNewCritere.Name = "btnNewCritere"
        btnNewCritere.Size = New Size(75, 26)
        btnNewCritere.Values.Text = "Nouveau"
        ' 
        ' btnAddCritere
        ' 
        btnAddCritere.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnAddCritere.Location = New Point(406, 354)
        btnAddCritere.Name = "btnAddCritere"
        btnAddCritere.Size = New Size(75, 26)
        btnAddCritere.Values.Text = "Ajouter"
        ' 
        ' btnModifCritere
        ' 
        btnModifCritere.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnModifCritere.Location = New Point(487, 354)
        btnModifCritere.Name = "btnModifCritere"
        btnModifCritere.Size = New Size(75, 26)
        btnModifCritere.Values.Text = "Modifier"
        ' 
        ' btnSupprCritere
        ' 
        btnSupprCritere.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnSupprCritere.Location = New Point(568, 354)
        btnSupprCritere.Name = "btnSupprCritere"
        btnSupprCritere.Size = New Size(75, 26)
        btnSupprCritere.Values.Text = "Supprimer"
        ' 
        ' btnEffacerCritere
        ' 
        btnEffacerCritere.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnEffacerCritere.Location = New Point(649, 354)
        btnEffacerCritere.Name = "btnEffacerCritere"
        btnEffacerCritere.Size = New Size(75, 26)
        btnEffacerCritere.Values.Text = "Effacer"
        ' 
        ' Btn_Fermer
        ' 
        Btn_Fermer.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Btn_Fermer.Location = New Point(649, 390)
        Btn_Fermer.Name = "Btn_Fermer"
        Btn_Fermer.Size = New Size(75, 26)
        Btn_Fermer.Values.Text = "Fermer"
        ' 
        ' MajCriteres
        ' 
        AutoScaleDimensions = New SizeF(6.0F, 14.0F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(730, 446)
        Controls.Add(dGridCriteres)
        Controls.Add(grpSaisie)
        Controls.Add(btnNewCritere)
        Controls.Add(btnAddCritere)
        Controls.Add(btnModifCritere)
        Controls.Add(btnSupprCritere)
        Controls.Add(btnEffacerCritere)
        Controls.Add(Btn_Fermer)
        Name = "MajCriteres"
        ShowStatusStrip = True
        StartPosition = FormStartPosition.CenterParent
        Text = "Concours - Critères de participation"
        CType(dBindListeCriteres, ComponentModel.ISupportInitialize).EndInit()
        CType(dBindCritereMaj, ComponentModel.ISupportInitialize).EndInit()
        CType(dGridCriteres, ComponentModel.ISupportInitialize).EndInit()
        CType(grpSaisie, ComponentModel.ISupportInitialize).EndInit()
        grpSaisie.ResumeLayout(False)
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents dBindListeCriteres As System.Windows.Forms.BindingSource
    Friend WithEvents dBindCritereMaj As System.Windows.Forms.BindingSource
    Friend WithEvents dGridCriteres As GallaTor.Winforms.Krypton.Controls.DataGridView
    Friend WithEvents colRace As DataGridViewTextBoxColumn
    Friend WithEvents colCategorie As DataGridViewTextBoxColumn
    Friend WithEvents colNumLact As DataGridViewTextBoxColumn
    Friend WithEvents colAgeMin As DataGridViewTextBoxColumn
    Friend WithEvents colAgeMax As DataGridViewTextBoxColumn
    Friend WithEvents colTBMin As DataGridViewTextBoxColumn
    Friend WithEvents colTAMin As DataGridViewTextBoxColumn
    Friend WithEvents colLaitMin As DataGridViewTextBoxColumn
    Friend WithEvents colAgeVelMin As DataGridViewTextBoxColumn
    Friend WithEvents colAgeVelMax As DataGridViewTextBoxColumn
    Friend WithEvents colLaitMeilleurCtl As DataGridViewTextBoxColumn
    Friend WithEvents colCommentaire As DataGridViewTextBoxColumn
    Friend WithEvents grpSaisie As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Friend WithEvents cmbRace As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
    Friend WithEvents cmbCategorie As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
    Friend WithEvents txtNumLactation As GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox
    Friend WithEvents txtAgeMinimum As GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox
    Friend WithEvents txtAgeMaximum As GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox
    Friend WithEvents txtTBMinimum As GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox
    Friend WithEvents txtTAMinimum As GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox
    Friend WithEvents txtLaitMinimum As GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox
    Friend WithEvents txtAgePremVelMinimum As GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox
    Friend WithEvents txtAgePremVelMaximum As GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox
    Friend WithEvents txtLaitMeilleurCtlMinimum As GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox
    Friend WithEvents txtCommentaire As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Friend WithEvents btnNewCritere As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents btnAddCritere As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents btnModifCritere As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents btnSupprCritere As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents btnEffacerCritere As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents Btn_Fermer As ComponentFactory.Krypton.Toolkit.KryptonButton
End Class
