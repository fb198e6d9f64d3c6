Namespace Elevage.Winforms.Krypton.Forms.Ipg

    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class OpComVersVse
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
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(OpComVersVse))
            Me.txtDossierFichiers = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
            Me.txtNomEntrees = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
            Me.txtNomSorties = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
            Me.lblDecalage = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
            Me.numDecalage = New ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown()
            Me.txtDossierVse = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
            Me.btnRechercher = New ComponentFactory.Krypton.Toolkit.KryptonButton()
            Me.dGrid_Fichiers = New GallaTor.Winforms.Krypton.Controls.DataGridView()
            Me.Col_Selected = New System.Windows.Forms.DataGridViewCheckBoxColumn()
            Me.Col_ImageStatut = New System.Windows.Forms.DataGridViewImageColumn()
            Me.Col_LibelleTypeMouvement = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.Col_LibelleSemaine = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.Col_FichierEllipsis = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.dBindFichiers = New System.Windows.Forms.BindingSource(Me.components)
            Me.dGrid_Mouvements = New GallaTor.Winforms.Krypton.Controls.DataGridView()
            Me.Col_MvtLibelleTypeMouvement = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.Col_DateMouvement = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.Col_BovinFormatted = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.Col_OpComFormatted = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.Col_ClientFormatted = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.Col_DenominationClient = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.Col_CentreRassemblementFormatted = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.dBindMouvements = New System.Windows.Forms.BindingSource(Me.components)
            Me.btnGenerer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
            Me.btnFermer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
            CType(Me.numDecalage, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.dGrid_Fichiers, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.dBindFichiers, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.dGrid_Mouvements, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.dBindMouvements, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'txtDossierFichiers
            '
            Me.txtDossierFichiers.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.txtDossierFichiers.LabelText = "Dossier des fichiers Op'Com"
            Me.txtDossierFichiers.Location = New System.Drawing.Point(12, 12)
            Me.txtDossierFichiers.Name = "txtDossierFichiers"
            Me.txtDossierFichiers.Size = New System.Drawing.Size(650, 20)
            Me.txtDossierFichiers.TabIndex = 0
            '
            'txtNomEntrees
            '
            Me.txtNomEntrees.LabelText = "Fichiers d'entrées"
            Me.txtNomEntrees.Location = New System.Drawing.Point(12, 38)
            Me.txtNomEntrees.Name = "txtNomEntrees"
            Me.txtNomEntrees.Size = New System.Drawing.Size(270, 20)
            Me.txtNomEntrees.TabIndex = 1
            '
            'txtNomSorties
            '
            Me.txtNomSorties.LabelText = "Fichiers de sorties"
            Me.txtNomSorties.Location = New System.Drawing.Point(300, 38)
            Me.txtNomSorties.Name = "txtNomSorties"
            Me.txtNomSorties.Size = New System.Drawing.Size(270, 20)
            Me.txtNomSorties.TabIndex = 2
            '
            'lblDecalage
            '
            Me.lblDecalage.Location = New System.Drawing.Point(12, 64)
            Me.lblDecalage.Name = "lblDecalage"
            Me.lblDecalage.Size = New System.Drawing.Size(170, 20)
            Me.lblDecalage.TabIndex = 3
            Me.lblDecalage.Values.Text = "Décalage de semaine (jours)"
            '
            'numDecalage
            '
            Me.numDecalage.Location = New System.Drawing.Point(185, 64)
            Me.numDecalage.Maximum = New Decimal(New Integer() {6, 0, 0, 0})
            Me.numDecalage.Minimum = New Decimal(New Integer() {6, 0, 0, -2147483648})
            Me.numDecalage.Name = "numDecalage"
            Me.numDecalage.Size = New System.Drawing.Size(50, 20)
            Me.numDecalage.TabIndex = 4
            '
            'txtDossierVse
            '
            Me.txtDossierVse.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.txtDossierVse.LabelText = "Dossier des fichiers VSE"
            Me.txtDossierVse.Location = New System.Drawing.Point(300, 64)
            Me.txtDossierVse.Name = "txtDossierVse"
            Me.txtDossierVse.Size = New System.Drawing.Size(362, 20)
            Me.txtDossierVse.TabIndex = 5
            '
            'btnRechercher
            '
            Me.btnRechercher.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.btnRechercher.Location = New System.Drawing.Point(672, 10)
            Me.btnRechercher.Name = "btnRechercher"
            Me.btnRechercher.Size = New System.Drawing.Size(100, 25)
            Me.btnRechercher.TabIndex = 6
            Me.btnRechercher.Values.Text = "Rechercher"
            '
            'dGrid_Fichiers
            '
            Me.dGrid_Fichiers.AllowUserToAddRows = False
            Me.dGrid_Fichiers.AllowUserToDeleteRows = False
            Me.dGrid_Fichiers.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.dGrid_Fichiers.AutoGenerateColumns = False
            Me.dGrid_Fichiers.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_Selected, Me.Col_ImageStatut, Me.Col_LibelleTypeMouvement, Me.Col_LibelleSemaine, Me.Col_FichierEllipsis})
            Me.dGrid_Fichiers.DataSource = Me.dBindFichiers
            Me.dGrid_Fichiers.Location = New System.Drawing.Point(12, 92)
            Me.dGrid_Fichiers.Name = "dGrid_Fichiers"
            Me.dGrid_Fichiers.Size = New System.Drawing.Size(760, 150)
            Me.dGrid_Fichiers.TabIndex = 7
            '
            'Col_Selected
            '
            Me.Col_Selected.DataPropertyName = "Selected"
            Me.Col_Selected.HeaderText = ""
            Me.Col_Selected.Name = "Col_Selected"
            Me.Col_Selected.Width = 30
            '
            'Col_ImageStatut
            '
            Me.Col_ImageStatut.DataPropertyName = "ImageStatut"
            Me.Col_ImageStatut.HeaderText = ""
            Me.Col_ImageStatut.Name = "Col_ImageStatut"
            Me.Col_ImageStatut.ReadOnly = True
            Me.Col_ImageStatut.Width = 24
            '
            'Col_LibelleTypeMouvement
            '
            Me.Col_LibelleTypeMouvement.DataPropertyName = "LibelleTypeMouvement"
            Me.Col_LibelleTypeMouvement.HeaderText = "Type"
            Me.Col_LibelleTypeMouvement.Name = "Col_LibelleTypeMouvement"
            Me.Col_LibelleTypeMouvement.ReadOnly = True
            Me.Col_LibelleTypeMouvement.Width = 70
            '
            'Col_LibelleSemaine
            '
            Me.Col_LibelleSemaine.DataPropertyName = "LibelleSemaine"
            Me.Col_LibelleSemaine.HeaderText = "Semaine"
            Me.Col_LibelleSemaine.Name = "Col_LibelleSemaine"
            Me.Col_LibelleSemaine.ReadOnly = True
            Me.Col_LibelleSemaine.Width = 80
            '
            'Col_FichierEllipsis
            '
            Me.Col_FichierEllipsis.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
            Me.Col_FichierEllipsis.DataPropertyName = "FichierEllipsis"
            Me.Col_FichierEllipsis.HeaderText = "Fichier"
            Me.Col_FichierEllipsis.Name = "Col_FichierEllipsis"
            Me.Col_FichierEllipsis.ReadOnly = True
            '
            'dBindFichiers
            '
            Me.dBindFichiers.DataSource = GetType(Lordaren.Elevage.Objets.OpCom.FichierOpCom)
            '
            'dGrid_Mouvements
            '
            Me.dGrid_Mouvements.AllowUserToAddRows = False
            Me.dGrid_Mouvements.AllowUserToDeleteRows = False
            Me.dGrid_Mouvements.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.dGrid_Mouvements.AutoGenerateColumns = False
            Me.dGrid_Mouvements.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_MvtLibelleTypeMouvement, Me.Col_DateMouvement, Me.Col_BovinFormatted, Me.Col_OpComFormatted, Me.Col_ClientFormatted, Me.Col_DenominationClient, Me.Col_CentreRassemblementFormatted})
            Me.dGrid_Mouvements.DataSource = Me.dBindMouvements
            Me.dGrid_Mouvements.Location = New System.Drawing.Point(12, 250)
            Me.dGrid_Mouvements.Name = "dGrid_Mouvements"
            Me.dGrid_Mouvements.ReadOnly = True
            Me.dGrid_Mouvements.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
            Me.dGrid_Mouvements.Size = New System.Drawing.Size(760, 240)
            Me.dGrid_Mouvements.TabIndex = 8
            '
            'Col_MvtLibelleTypeMouvement
            '
            Me.Col_MvtLibelleTypeMouvement.DataPropertyName = "LibelleTypeMouvement"
            Me.Col_MvtLibelleTypeMouvement.HeaderText = "Type"
            Me.Col_MvtLibelleTypeMouvement.Name = "Col_MvtLibelleTypeMouvement"
            Me.Col_MvtLibelleTypeMouvement.Width = 70
            '
            'Col_DateMouvement
            '
            Me.Col_DateMouvement.DataPropertyName = "DateMouvement"
            Me.Col_DateMouvement.DefaultCellStyle.Format = "d"
            Me.Col_DateMouvement.HeaderText = "Date"
            Me.Col_DateMouvement.Name = "Col_DateMouvement"
            Me.Col_DateMouvement.Width = 80
            '
            'Col_BovinFormatted
            '
            Me.Col_BovinFormatted.DataPropertyName = "BovinFormatted"
            Me.Col_BovinFormatted.HeaderText = "Bovin"
            Me.Col_BovinFormatted.Name = "Col_BovinFormatted"
            '
            'Col_OpComFormatted
            '
            Me.Col_OpComFormatted.DataPropertyName = "OpComFormatted"
            Me.Col_OpComFormatted.HeaderText = "Op'Com"
            Me.Col_OpComFormatted.Name = "Col_OpComFormatted"
            '
            'Col_ClientFormatted
            '
            Me.Col_ClientFormatted.DataPropertyName = "ClientFormatted"
            Me.Col_ClientFormatted.HeaderText = "Client"
            Me.Col_ClientFormatted.Name = "Col_ClientFormatted"
            '
            'Col_DenominationClient
            '
            Me.Col_DenominationClient.DataPropertyName = "DenominationClient"
            Me.Col_DenominationClient.HeaderText = "Dénomination"
            Me.Col_DenominationClient.Name = "Col_DenominationClient"
            Me.Col_DenominationClient.Width = 140
            '
            'Col_CentreRassemblementFormatted
            '
            Me.Col_CentreRassemblementFormatted.DataPropertyName = "CentreRassemblementFormatted"
            Me.Col_CentreRassemblementFormatted.HeaderText = "Centre de rassemblement"
            Me.Col_CentreRassemblementFormatted.Name = "Col_CentreRassemblementFormatted"
            Me.Col_CentreRassemblementFormatted.Width = 140
            '
            'dBindMouvements
            '
            Me.dBindMouvements.DataSource = GetType(Lordaren.Elevage.Objets.OpCom.MvtOpCom)
            '
            'btnGenerer
            '
            Me.btnGenerer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.btnGenerer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.btnGenerer.Location = New System.Drawing.Point(12, 500)
            Me.btnGenerer.Name = "btnGenerer"
            Me.btnGenerer.Size = New System.Drawing.Size(217, 25)
            Me.btnGenerer.TabIndex = 9
            Me.btnGenerer.Values.Image = CType(resources.GetObject("btnGenerer.Values.Image"), System.Drawing.Image)
            Me.btnGenerer.Values.Text = "GÉNÉRER LE FICHIER VSE"
            '
            'btnFermer
            '
            Me.btnFermer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.btnFermer.Location = New System.Drawing.Point(702, 500)
            Me.btnFermer.Name = "btnFermer"
            Me.btnFermer.Size = New System.Drawing.Size(70, 25)
            Me.btnFermer.TabIndex = 10
            Me.btnFermer.Values.Text = "Fermer"
            '
            'OpComVersVse
            '
            Me.ClientSize = New System.Drawing.Size(784, 560)
            Me.Controls.Add(Me.txtDossierFichiers)
            Me.Controls.Add(Me.txtNomEntrees)
            Me.Controls.Add(Me.txtNomSorties)
            Me.Controls.Add(Me.lblDecalage)
            Me.Controls.Add(Me.numDecalage)
            Me.Controls.Add(Me.txtDossierVse)
            Me.Controls.Add(Me.btnRechercher)
            Me.Controls.Add(Me.dGrid_Fichiers)
            Me.Controls.Add(Me.dGrid_Mouvements)
            Me.Controls.Add(Me.btnGenerer)
            Me.Controls.Add(Me.btnFermer)
            Me.Name = "OpComVersVse"
            Me.ShowStatusStrip = True
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            Me.Text = "Opérateurs commerciaux - Génération d'un fichier VSE"
            CType(Me.numDecalage, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.dGrid_Fichiers, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.dBindFichiers, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.dGrid_Mouvements, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.dBindMouvements, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)
            Me.PerformLayout()

        End Sub
        Friend WithEvents txtDossierFichiers As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
        Friend WithEvents txtNomEntrees As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
        Friend WithEvents txtNomSorties As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
        Friend WithEvents lblDecalage As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Friend WithEvents numDecalage As ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown
        Friend WithEvents txtDossierVse As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
        Friend WithEvents btnRechercher As ComponentFactory.Krypton.Toolkit.KryptonButton
        Friend WithEvents dGrid_Fichiers As GallaTor.Winforms.Krypton.Controls.DataGridView
        Friend WithEvents Col_Selected As System.Windows.Forms.DataGridViewCheckBoxColumn
        Friend WithEvents Col_ImageStatut As System.Windows.Forms.DataGridViewImageColumn
        Friend WithEvents Col_LibelleTypeMouvement As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents Col_LibelleSemaine As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents Col_FichierEllipsis As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents dBindFichiers As System.Windows.Forms.BindingSource
        Friend WithEvents dGrid_Mouvements As GallaTor.Winforms.Krypton.Controls.DataGridView
        Friend WithEvents Col_MvtLibelleTypeMouvement As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents Col_DateMouvement As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents Col_BovinFormatted As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents Col_OpComFormatted As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents Col_ClientFormatted As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents Col_DenominationClient As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents Col_CentreRassemblementFormatted As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents dBindMouvements As System.Windows.Forms.BindingSource
        Friend WithEvents btnGenerer As ComponentFactory.Krypton.Toolkit.KryptonButton
        Friend WithEvents btnFermer As ComponentFactory.Krypton.Toolkit.KryptonButton
    End Class

End Namespace
