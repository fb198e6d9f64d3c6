Namespace Facturation.Winforms.Krypton.Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CtlMajBordereauTransDetteAtm
    Inherits GallaTor.Winforms.Krypton.Controls.KryptonUserControl

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CtlMajBordereauTransDetteAtm))
        Me.btnCompositionCotis = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Btn_Modifier = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.txtDescription = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.txtNbBordereaux = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.Btn_Creer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Btn_Imprimer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Btn_OterValidation = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Btn_Valider = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.txtDtValidation = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
        Me.txtDtEmission = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
        Me.txtNumOrdre = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.Btn_New = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Btn_Effacer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Btn_Supprimer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Lbl_Titre = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.grpBoxComposition = New GallaTor.Winforms.Krypton.Controls.GroupBoxPanel()
        Me.LabeledTextBox1 = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.txtTotalTTC = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.grpBoxCaracteristique = New GallaTor.Winforms.Krypton.Controls.GroupBoxPanel()
        Me.ctlCampagne = New GallaTor.Winforms.Krypton.Controls.AnneeSelector()
        Me.btnPrintLettreAbandonCvo = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.btnExportListeATM = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.dialFolder = New System.Windows.Forms.FolderBrowserDialog()
        Me.dBindBordereauATM = New System.Windows.Forms.BindingSource(Me.components)
        CType(Me.txtDescription, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtNbBordereaux, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDtValidation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDtEmission, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtNumOrdre, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpBoxComposition, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpBoxComposition.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpBoxComposition.Panel.SuspendLayout()
        Me.grpBoxComposition.SuspendLayout()
        CType(Me.LabeledTextBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtTotalTTC, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpBoxCaracteristique, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpBoxCaracteristique.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpBoxCaracteristique.Panel.SuspendLayout()
        Me.grpBoxCaracteristique.SuspendLayout()
        CType(Me.ctlCampagne, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dBindBordereauATM, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnCompositionCotis
        '
        Me.btnCompositionCotis.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCompositionCotis.Location = New System.Drawing.Point(139, 6)
        Me.btnCompositionCotis.Name = "btnCompositionCotis"
        Me.btnCompositionCotis.Size = New System.Drawing.Size(130, 26)
        Me.btnCompositionCotis.TabIndex = 1
        Me.btnCompositionCotis.Values.Image = CType(resources.GetObject("btnCompositionCotis.Values.Image"), System.Drawing.Image)
        Me.btnCompositionCotis.Values.Text = "Composition"
        '
        'Btn_Modifier
        '
        Me.Btn_Modifier.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Modifier.Location = New System.Drawing.Point(410, 188)
        Me.Btn_Modifier.Name = "Btn_Modifier"
        Me.Btn_Modifier.Size = New System.Drawing.Size(68, 26)
        Me.Btn_Modifier.TabIndex = 4
        Me.Btn_Modifier.Values.Image = CType(resources.GetObject("Btn_Modifier.Values.Image"), System.Drawing.Image)
        Me.Btn_Modifier.Values.Text = "Modifier"
        '
        'txtDescription
        '
        Me.txtDescription.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDescription.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindBordereauATM, "Description", True))
        Me.txtDescription.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDescription.LabelText = "Description"
        Me.txtDescription.Location = New System.Drawing.Point(6, 53)
        Me.txtDescription.MaxLength = 32767
        Me.txtDescription.Multiline = True
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(300, 77)
        Me.txtDescription.TabIndex = 3
        Me.txtDescription.TextBackColor = System.Drawing.Color.Empty
        '
        'txtNbBordereaux
        '
        Me.txtNbBordereaux.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindBordereauATM, "NombreCotisations", True))
        Me.txtNbBordereaux.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNbBordereaux.LabelText = "Nb. cotisations"
        Me.txtNbBordereaux.Location = New System.Drawing.Point(3, 10)
        Me.txtNbBordereaux.MaxLength = 32767
        Me.txtNbBordereaux.Name = "txtNbBordereaux"
        Me.txtNbBordereaux.ReadOnly = True
        Me.txtNbBordereaux.Size = New System.Drawing.Size(131, 19)
        Me.txtNbBordereaux.TabIndex = 0
        Me.txtNbBordereaux.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtNbBordereaux.TextBackColor = System.Drawing.Color.Empty
        '
        'Btn_Creer
        '
        Me.Btn_Creer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Btn_Creer.Location = New System.Drawing.Point(6, 136)
        Me.Btn_Creer.Name = "Btn_Creer"
        Me.Btn_Creer.Size = New System.Drawing.Size(133, 26)
        Me.Btn_Creer.TabIndex = 4
        Me.Btn_Creer.Values.Image = CType(resources.GetObject("Btn_Creer.Values.Image"), System.Drawing.Image)
        Me.Btn_Creer.Values.Text = "Créer ce bordereau"
        '
        'Btn_Imprimer
        '
        Me.Btn_Imprimer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Imprimer.Location = New System.Drawing.Point(482, 188)
        Me.Btn_Imprimer.Name = "Btn_Imprimer"
        Me.Btn_Imprimer.Size = New System.Drawing.Size(120, 26)
        Me.Btn_Imprimer.TabIndex = 5
        Me.Btn_Imprimer.Values.Image = CType(resources.GetObject("Btn_Imprimer.Values.Image"), System.Drawing.Image)
        Me.Btn_Imprimer.Values.Text = "Imprimer ce bord."
        '
        'Btn_OterValidation
        '
        Me.Btn_OterValidation.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_OterValidation.Location = New System.Drawing.Point(215, 136)
        Me.Btn_OterValidation.Name = "Btn_OterValidation"
        Me.Btn_OterValidation.Size = New System.Drawing.Size(91, 26)
        Me.Btn_OterValidation.TabIndex = 7
        Me.Btn_OterValidation.Values.Image = CType(resources.GetObject("Btn_OterValidation.Values.Image"), System.Drawing.Image)
        Me.Btn_OterValidation.Values.Text = "Oter la valid."
        '
        'Btn_Valider
        '
        Me.Btn_Valider.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Valider.Location = New System.Drawing.Point(145, 136)
        Me.Btn_Valider.Name = "Btn_Valider"
        Me.Btn_Valider.Size = New System.Drawing.Size(64, 26)
        Me.Btn_Valider.TabIndex = 6
        Me.Btn_Valider.Values.Image = CType(resources.GetObject("Btn_Valider.Values.Image"), System.Drawing.Image)
        Me.Btn_Valider.Values.Text = "Valider"
        '
        'txtDtValidation
        '
        Me.txtDtValidation.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtDtValidation.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindBordereauATM, "DateValidation", True))
        Me.txtDtValidation.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDtValidation.LabelText = "Validé le"
        Me.txtDtValidation.Location = New System.Drawing.Point(6, 140)
        Me.txtDtValidation.MaxDate = New Date(9998, 12, 31, 0, 0, 0, 0)
        Me.txtDtValidation.MinDate = New Date(1753, 1, 1, 0, 0, 0, 0)
        Me.txtDtValidation.Name = "txtDtValidation"
        Me.txtDtValidation.ReadOnly = True
        Me.txtDtValidation.Size = New System.Drawing.Size(134, 18)
        Me.txtDtValidation.TabIndex = 5
        '
        'txtDtEmission
        '
        Me.txtDtEmission.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDtEmission.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindBordereauATM, "DateCreation", True))
        Me.txtDtEmission.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDtEmission.LabelText = "Bordereau créé le"
        Me.txtDtEmission.Location = New System.Drawing.Point(6, 29)
        Me.txtDtEmission.MaxDate = New Date(9998, 12, 31, 0, 0, 0, 0)
        Me.txtDtEmission.MinDate = New Date(1753, 1, 1, 0, 0, 0, 0)
        Me.txtDtEmission.Name = "txtDtEmission"
        Me.txtDtEmission.ReadOnly = True
        Me.txtDtEmission.Size = New System.Drawing.Size(191, 18)
        Me.txtDtEmission.TabIndex = 2
        '
        'txtNumOrdre
        '
        Me.txtNumOrdre.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNumOrdre.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindBordereauATM, "LibelleNumeroOrdre", True))
        Me.txtNumOrdre.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNumOrdre.LabelText = "N° d'ordre"
        Me.txtNumOrdre.Location = New System.Drawing.Point(166, 4)
        Me.txtNumOrdre.MaxLength = 32767
        Me.txtNumOrdre.Name = "txtNumOrdre"
        Me.txtNumOrdre.ReadOnly = True
        Me.txtNumOrdre.Size = New System.Drawing.Size(140, 19)
        Me.txtNumOrdre.TabIndex = 1
        Me.txtNumOrdre.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtNumOrdre.TextBackColor = System.Drawing.Color.Empty
        '
        'Btn_New
        '
        Me.Btn_New.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_New.Location = New System.Drawing.Point(394, 4)
        Me.Btn_New.Name = "Btn_New"
        Me.Btn_New.Size = New System.Drawing.Size(136, 26)
        Me.Btn_New.TabIndex = 1
        Me.Btn_New.Values.Image = CType(resources.GetObject("Btn_New.Values.Image"), System.Drawing.Image)
        Me.Btn_New.Values.Text = "Nouveau bordereau"
        '
        'Btn_Effacer
        '
        Me.Btn_Effacer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Effacer.Location = New System.Drawing.Point(536, 4)
        Me.Btn_Effacer.Name = "Btn_Effacer"
        Me.Btn_Effacer.Size = New System.Drawing.Size(66, 26)
        Me.Btn_Effacer.TabIndex = 8
        Me.Btn_Effacer.Values.Image = CType(resources.GetObject("Btn_Effacer.Values.Image"), System.Drawing.Image)
        Me.Btn_Effacer.Values.Text = "Effacer"
        '
        'Btn_Supprimer
        '
        Me.Btn_Supprimer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Supprimer.Location = New System.Drawing.Point(327, 188)
        Me.Btn_Supprimer.Name = "Btn_Supprimer"
        Me.Btn_Supprimer.Size = New System.Drawing.Size(79, 26)
        Me.Btn_Supprimer.TabIndex = 9
        Me.Btn_Supprimer.Values.Image = CType(resources.GetObject("Btn_Supprimer.Values.Image"), System.Drawing.Image)
        Me.Btn_Supprimer.Values.Text = "Supprimer"
        '
        'Lbl_Titre
        '
        Me.Lbl_Titre.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
        Me.Lbl_Titre.Location = New System.Drawing.Point(3, 4)
        Me.Lbl_Titre.Name = "Lbl_Titre"
        Me.Lbl_Titre.Size = New System.Drawing.Size(382, 24)
        Me.Lbl_Titre.TabIndex = 0
        Me.Lbl_Titre.Values.Text = "Saisie / Modif. bord. de transfert de dette ATM"
        '
        'grpBoxComposition
        '
        Me.grpBoxComposition.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpBoxComposition.CaptionStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.NormalPanel
        Me.grpBoxComposition.Location = New System.Drawing.Point(327, 33)
        Me.grpBoxComposition.Name = "grpBoxComposition"
        '
        'grpBoxComposition.Panel
        '
        Me.grpBoxComposition.Panel.Controls.Add(Me.LabeledTextBox1)
        Me.grpBoxComposition.Panel.Controls.Add(Me.txtTotalTTC)
        Me.grpBoxComposition.Panel.Controls.Add(Me.btnCompositionCotis)
        Me.grpBoxComposition.Panel.Controls.Add(Me.txtNbBordereaux)
        Me.grpBoxComposition.Size = New System.Drawing.Size(276, 88)
        Me.grpBoxComposition.TabIndex = 3
        Me.grpBoxComposition.Text = "Composition du bordereau"
        Me.grpBoxComposition.Values.Heading = "Composition du bordereau"
        '
        'LabeledTextBox1
        '
        Me.LabeledTextBox1.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindBordereauATM, "LibelleCvoTotalUbe", True))
        Me.LabeledTextBox1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabeledTextBox1.LabelText = "Total UBE"
        Me.LabeledTextBox1.Location = New System.Drawing.Point(3, 45)
        Me.LabeledTextBox1.MaxLength = 32767
        Me.LabeledTextBox1.Name = "LabeledTextBox1"
        Me.LabeledTextBox1.ReadOnly = True
        Me.LabeledTextBox1.Size = New System.Drawing.Size(130, 19)
        Me.LabeledTextBox1.TabIndex = 4
        Me.LabeledTextBox1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.LabeledTextBox1.TextBackColor = System.Drawing.Color.Empty
        '
        'txtTotalTTC
        '
        Me.txtTotalTTC.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindBordereauATM, "LibelleCvoTotalHT", True))
        Me.txtTotalTTC.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTotalTTC.LabelText = "Total HT"
        Me.txtTotalTTC.Location = New System.Drawing.Point(132, 45)
        Me.txtTotalTTC.MaxLength = 32767
        Me.txtTotalTTC.Name = "txtTotalTTC"
        Me.txtTotalTTC.ReadOnly = True
        Me.txtTotalTTC.Size = New System.Drawing.Size(137, 19)
        Me.txtTotalTTC.TabIndex = 5
        Me.txtTotalTTC.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtTotalTTC.TextBackColor = System.Drawing.Color.Empty
        '
        'grpBoxCaracteristique
        '
        Me.grpBoxCaracteristique.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpBoxCaracteristique.Location = New System.Drawing.Point(6, 33)
        Me.grpBoxCaracteristique.Name = "grpBoxCaracteristique"
        '
        'grpBoxCaracteristique.Panel
        '
        Me.grpBoxCaracteristique.Panel.Controls.Add(Me.ctlCampagne)
        Me.grpBoxCaracteristique.Panel.Controls.Add(Me.txtDtEmission)
        Me.grpBoxCaracteristique.Panel.Controls.Add(Me.txtNumOrdre)
        Me.grpBoxCaracteristique.Panel.Controls.Add(Me.txtDescription)
        Me.grpBoxCaracteristique.Panel.Controls.Add(Me.txtDtValidation)
        Me.grpBoxCaracteristique.Panel.Controls.Add(Me.Btn_Creer)
        Me.grpBoxCaracteristique.Panel.Controls.Add(Me.Btn_Valider)
        Me.grpBoxCaracteristique.Panel.Controls.Add(Me.Btn_OterValidation)
        Me.grpBoxCaracteristique.Size = New System.Drawing.Size(315, 186)
        Me.grpBoxCaracteristique.TabIndex = 2
        Me.grpBoxCaracteristique.Text = "Caractéristiques du bordereau"
        Me.grpBoxCaracteristique.Values.Description = "ID: {0}"
        Me.grpBoxCaracteristique.Values.Heading = "Caractéristiques du bordereau"
        '
        'ctlCampagne
        '
        Me.ctlCampagne.DataBindings.Add(New System.Windows.Forms.Binding("Annee", Me.dBindBordereauATM, "Campagne", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.ctlCampagne.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlCampagne.Location = New System.Drawing.Point(6, 4)
        Me.ctlCampagne.Name = "ctlCampagne"
        Me.ctlCampagne.Size = New System.Drawing.Size(158, 20)
        Me.ctlCampagne.TabIndex = 0
        Me.ctlCampagne.Titre = "Campagne C.V.O"
        '
        'btnPrintLettreAbandonCvo
        '
        Me.btnPrintLettreAbandonCvo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPrintLettreAbandonCvo.Location = New System.Drawing.Point(328, 124)
        Me.btnPrintLettreAbandonCvo.Name = "btnPrintLettreAbandonCvo"
        Me.btnPrintLettreAbandonCvo.Size = New System.Drawing.Size(274, 26)
        Me.btnPrintLettreAbandonCvo.TabIndex = 6
        Me.btnPrintLettreAbandonCvo.Values.Image = CType(resources.GetObject("btnPrintLettreAbandonCvo.Values.Image"), System.Drawing.Image)
        Me.btnPrintLettreAbandonCvo.Values.Text = "Imprimer la lettre d'information pour l'éleveur"
        '
        'btnExportListeATM
        '
        Me.btnExportListeATM.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExportListeATM.Location = New System.Drawing.Point(327, 156)
        Me.btnExportListeATM.Name = "btnExportListeATM"
        Me.btnExportListeATM.Size = New System.Drawing.Size(133, 26)
        Me.btnExportListeATM.TabIndex = 7
        Me.btnExportListeATM.Values.Image = CType(resources.GetObject("btnExportListeATM.Values.Image"), System.Drawing.Image)
        Me.btnExportListeATM.Values.Text = "Créer fichier A.T.M"
        '
        'dBindBordereauATM
        '
        Me.dBindBordereauATM.DataSource = GetType(Global.Lordaren.Facturation.Objets.BordereauTransDetteAtm)
        '
        'CtlMajBordereauTransDetteAtm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Normal
        Me.Controls.Add(Me.btnExportListeATM)
        Me.Controls.Add(Me.btnPrintLettreAbandonCvo)
        Me.Controls.Add(Me.grpBoxCaracteristique)
        Me.Controls.Add(Me.grpBoxComposition)
        Me.Controls.Add(Me.Lbl_Titre)
        Me.Controls.Add(Me.Btn_Modifier)
        Me.Controls.Add(Me.Btn_Imprimer)
        Me.Controls.Add(Me.Btn_New)
        Me.Controls.Add(Me.Btn_Effacer)
        Me.Controls.Add(Me.Btn_Supprimer)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MinimumSize = New System.Drawing.Size(606, 222)
        Me.Name = "CtlMajBordereauTransDetteATM"
        Me.Size = New System.Drawing.Size(606, 222)
        CType(Me.txtDescription, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtNbBordereaux, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDtValidation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDtEmission, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtNumOrdre, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpBoxComposition.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpBoxComposition.Panel.ResumeLayout(False)
        CType(Me.grpBoxComposition, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpBoxComposition.ResumeLayout(False)
        CType(Me.LabeledTextBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtTotalTTC, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpBoxCaracteristique.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpBoxCaracteristique.Panel.ResumeLayout(False)
        CType(Me.grpBoxCaracteristique, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpBoxCaracteristique.ResumeLayout(False)
        CType(Me.ctlCampagne, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dBindBordereauATM, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private WithEvents Btn_New As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Btn_Effacer As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Btn_Supprimer As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents dBindBordereauATM As System.Windows.Forms.BindingSource
    Private WithEvents txtDtEmission As GallaTor.Winforms.Krypton.Controls.LabeledDateSelector
    Private WithEvents txtNumOrdre As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents txtDtValidation As GallaTor.Winforms.Krypton.Controls.LabeledDateSelector
    Private WithEvents Btn_OterValidation As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Btn_Valider As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Btn_Creer As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Btn_Imprimer As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents txtNbBordereaux As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents txtDescription As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents Btn_Modifier As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents btnCompositionCotis As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Lbl_Titre As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents grpBoxComposition As GallaTor.Winforms.Krypton.Controls.GroupBoxPanel
    Private WithEvents grpBoxCaracteristique As GallaTor.Winforms.Krypton.Controls.GroupBoxPanel
    Private WithEvents txtTotalTTC As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents LabeledTextBox1 As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents btnPrintLettreAbandonCvo As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents btnExportListeATM As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents ctlCampagne As GallaTor.Winforms.Krypton.Controls.AnneeSelector
    Private WithEvents dialFolder As System.Windows.Forms.FolderBrowserDialog

End Class
End Namespace
