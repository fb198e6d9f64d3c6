Namespace Elevage.Winforms.Krypton.Forms.Ipg

    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class ConsultEqua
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
            Me.dBindEtablissement = New System.Windows.Forms.BindingSource(Me.components)
            Me.dBindDocuments = New System.Windows.Forms.BindingSource(Me.components)
            Me.txtNumCheptel = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
            Me.txtDtRech = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
            Me.btnRechercher = New ComponentFactory.Krypton.Toolkit.KryptonButton()
            Me.txtNomEtablissement = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
            Me.txtNumeroServeurVocal = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
            Me.txtNumeroAssistance = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
            Me.txtNomResponsable = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
            Me.txtTelephoneResponsable = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
            Me.txtMailResponsable = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
            Me.txtNotes = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
            Me.lnkSiteWeb = New ComponentFactory.Krypton.Toolkit.KryptonLinkLabel()
            Me.dGrid_Documents = New GallaTor.Winforms.Krypton.Controls.DataGridView()
            Me.Col_NomDocument = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.Col_DateDebutValidite = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.Col_DateFinValidite = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.Col_CheminDocument = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.btnFermer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
            CType(Me.dBindEtablissement, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.dBindDocuments, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.txtDtRech, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.dGrid_Documents, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'dBindEtablissement
            '
            Me.dBindEtablissement.DataSource = GetType(Lordaren.Elevage.Objets.References.EquarissageEtablissement)
            '
            'dBindDocuments
            '
            Me.dBindDocuments.DataSource = GetType(Lordaren.Elevage.Objets.References.EquarissageDocument)
            '
            'txtNumCheptel
            '
            Me.txtNumCheptel.LabelText = "N° de cheptel"
            Me.txtNumCheptel.Location = New System.Drawing.Point(12, 12)
            Me.txtNumCheptel.MaxLength = 8
            Me.txtNumCheptel.Name = "txtNumCheptel"
            Me.txtNumCheptel.Size = New System.Drawing.Size(200, 22)
            Me.txtNumCheptel.TabIndex = 0
            '
            'txtDtRech
            '
            Me.txtDtRech.LabelText = "A la date du"
            Me.txtDtRech.Location = New System.Drawing.Point(222, 12)
            Me.txtDtRech.Name = "txtDtRech"
            Me.txtDtRech.Size = New System.Drawing.Size(200, 22)
            Me.txtDtRech.TabIndex = 1
            '
            'btnRechercher
            '
            Me.btnRechercher.Location = New System.Drawing.Point(432, 10)
            Me.btnRechercher.Name = "btnRechercher"
            Me.btnRechercher.Size = New System.Drawing.Size(100, 25)
            Me.btnRechercher.TabIndex = 2
            Me.btnRechercher.Values.Text = "Rechercher"
            '
            'txtNomEtablissement
            '
            Me.txtNomEtablissement.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindEtablissement, "NomEtablissement", True))
            Me.txtNomEtablissement.LabelText = "Etablissement"
            Me.txtNomEtablissement.Location = New System.Drawing.Point(12, 45)
            Me.txtNomEtablissement.Name = "txtNomEtablissement"
            Me.txtNomEtablissement.ReadOnly = True
            Me.txtNomEtablissement.Size = New System.Drawing.Size(460, 22)
            Me.txtNomEtablissement.TabIndex = 10
            '
            'txtNumeroServeurVocal
            '
            Me.txtNumeroServeurVocal.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindEtablissement, "NumeroServeurVocal", True))
            Me.txtNumeroServeurVocal.LabelText = "Serveur vocal"
            Me.txtNumeroServeurVocal.Location = New System.Drawing.Point(12, 73)
            Me.txtNumeroServeurVocal.Name = "txtNumeroServeurVocal"
            Me.txtNumeroServeurVocal.ReadOnly = True
            Me.txtNumeroServeurVocal.Size = New System.Drawing.Size(460, 22)
            Me.txtNumeroServeurVocal.TabIndex = 11
            '
            'txtNumeroAssistance
            '
            Me.txtNumeroAssistance.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindEtablissement, "NumeroAssistance", True))
            Me.txtNumeroAssistance.LabelText = "Assistance"
            Me.txtNumeroAssistance.Location = New System.Drawing.Point(12, 101)
            Me.txtNumeroAssistance.Name = "txtNumeroAssistance"
            Me.txtNumeroAssistance.ReadOnly = True
            Me.txtNumeroAssistance.Size = New System.Drawing.Size(460, 22)
            Me.txtNumeroAssistance.TabIndex = 12
            '
            'txtNomResponsable
            '
            Me.txtNomResponsable.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindEtablissement, "NomResponsable", True))
            Me.txtNomResponsable.LabelText = "Responsable"
            Me.txtNomResponsable.Location = New System.Drawing.Point(12, 129)
            Me.txtNomResponsable.Name = "txtNomResponsable"
            Me.txtNomResponsable.ReadOnly = True
            Me.txtNomResponsable.Size = New System.Drawing.Size(460, 22)
            Me.txtNomResponsable.TabIndex = 13
            '
            'txtTelephoneResponsable
            '
            Me.txtTelephoneResponsable.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindEtablissement, "TelephoneResponsable", True))
            Me.txtTelephoneResponsable.LabelText = "Tél. responsable"
            Me.txtTelephoneResponsable.Location = New System.Drawing.Point(12, 157)
            Me.txtTelephoneResponsable.Name = "txtTelephoneResponsable"
            Me.txtTelephoneResponsable.ReadOnly = True
            Me.txtTelephoneResponsable.Size = New System.Drawing.Size(460, 22)
            Me.txtTelephoneResponsable.TabIndex = 14
            '
            'txtMailResponsable
            '
            Me.txtMailResponsable.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindEtablissement, "MailResponsable", True))
            Me.txtMailResponsable.LabelText = "Mail responsable"
            Me.txtMailResponsable.Location = New System.Drawing.Point(12, 185)
            Me.txtMailResponsable.Name = "txtMailResponsable"
            Me.txtMailResponsable.ReadOnly = True
            Me.txtMailResponsable.Size = New System.Drawing.Size(460, 22)
            Me.txtMailResponsable.TabIndex = 15
            '
            'txtNotes
            '
            Me.txtNotes.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindEtablissement, "Notes", True))
            Me.txtNotes.LabelText = "Notes"
            Me.txtNotes.Location = New System.Drawing.Point(12, 213)
            Me.txtNotes.Name = "txtNotes"
            Me.txtNotes.ReadOnly = True
            Me.txtNotes.Size = New System.Drawing.Size(460, 22)
            Me.txtNotes.TabIndex = 16
            '
            'lnkSiteWeb
            '
            Me.lnkSiteWeb.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindEtablissement, "SiteWeb", True))
            Me.lnkSiteWeb.Location = New System.Drawing.Point(12, 241)
            Me.lnkSiteWeb.Name = "lnkSiteWeb"
            Me.lnkSiteWeb.TabIndex = 20
            '
            'dGrid_Documents
            '
            Me.dGrid_Documents.AllowUserToAddRows = False
            Me.dGrid_Documents.AllowUserToDeleteRows = False
            Me.dGrid_Documents.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.dGrid_Documents.AutoGenerateColumns = False
            Me.dGrid_Documents.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_NomDocument, Me.Col_DateDebutValidite, Me.Col_DateFinValidite, Me.Col_CheminDocument})
            Me.dGrid_Documents.DataSource = Me.dBindDocuments
            Me.dGrid_Documents.Location = New System.Drawing.Point(12, 269)
            Me.dGrid_Documents.Name = "dGrid_Documents"
            Me.dGrid_Documents.ReadOnly = True
            Me.dGrid_Documents.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
            Me.dGrid_Documents.Size = New System.Drawing.Size(600, 150)
            Me.dGrid_Documents.TabIndex = 21
            '
            'Col_NomDocument
            '
            Me.Col_NomDocument.DataPropertyName = "NomDocument"
            Me.Col_NomDocument.HeaderText = "Document"
            Me.Col_NomDocument.Name = "Col_NomDocument"
            Me.Col_NomDocument.Width = 180
            '
            'Col_DateDebutValidite
            '
            Me.Col_DateDebutValidite.DataPropertyName = "DateDebutValidite"
            Me.Col_DateDebutValidite.DefaultCellStyle = New System.Windows.Forms.DataGridViewCellStyle() With {.Format = "d"}
            Me.Col_DateDebutValidite.HeaderText = "Début"
            Me.Col_DateDebutValidite.Name = "Col_DateDebutValidite"
            Me.Col_DateDebutValidite.Width = 80
            '
            'Col_DateFinValidite
            '
            Me.Col_DateFinValidite.DataPropertyName = "DateFinValidite"
            Me.Col_DateFinValidite.DefaultCellStyle = New System.Windows.Forms.DataGridViewCellStyle() With {.Format = "d"}
            Me.Col_DateFinValidite.HeaderText = "Fin"
            Me.Col_DateFinValidite.Name = "Col_DateFinValidite"
            Me.Col_DateFinValidite.Width = 80
            '
            'Col_CheminDocument
            '
            Me.Col_CheminDocument.DataPropertyName = "CheminDocument"
            Me.Col_CheminDocument.HeaderText = "Chemin"
            Me.Col_CheminDocument.Name = "Col_CheminDocument"
            Me.Col_CheminDocument.Width = 230
            '
            'btnFermer
            '
            Me.btnFermer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.btnFermer.Location = New System.Drawing.Point(542, 429)
            Me.btnFermer.Name = "btnFermer"
            Me.btnFermer.Size = New System.Drawing.Size(70, 25)
            Me.btnFermer.TabIndex = 22
            Me.btnFermer.Values.Text = "Fermer"
            '
            'ConsultEqua
            '
            Me.ClientSize = New System.Drawing.Size(624, 466)
            Me.Controls.Add(Me.txtNumCheptel)
            Me.Controls.Add(Me.txtDtRech)
            Me.Controls.Add(Me.btnRechercher)
            Me.Controls.Add(Me.txtNomEtablissement)
            Me.Controls.Add(Me.txtNumeroServeurVocal)
            Me.Controls.Add(Me.txtNumeroAssistance)
            Me.Controls.Add(Me.txtNomResponsable)
            Me.Controls.Add(Me.txtTelephoneResponsable)
            Me.Controls.Add(Me.txtMailResponsable)
            Me.Controls.Add(Me.txtNotes)
            Me.Controls.Add(Me.lnkSiteWeb)
            Me.Controls.Add(Me.dGrid_Documents)
            Me.Controls.Add(Me.btnFermer)
            Me.Name = "ConsultEqua"
            Me.Text = "Equarrisseur d'un cheptel"
            CType(Me.dBindEtablissement, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.dBindDocuments, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.txtDtRech, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.dGrid_Documents, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)
            Me.PerformLayout()

        End Sub
        Friend WithEvents dBindEtablissement As System.Windows.Forms.BindingSource
        Friend WithEvents dBindDocuments As System.Windows.Forms.BindingSource
        Friend WithEvents txtNumCheptel As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
        Friend WithEvents txtDtRech As GallaTor.Winforms.Krypton.Controls.LabeledDateSelector
        Friend WithEvents btnRechercher As ComponentFactory.Krypton.Toolkit.KryptonButton
        Friend WithEvents txtNomEtablissement As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
        Friend WithEvents txtNumeroServeurVocal As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
        Friend WithEvents txtNumeroAssistance As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
        Friend WithEvents txtNomResponsable As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
        Friend WithEvents txtTelephoneResponsable As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
        Friend WithEvents txtMailResponsable As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
        Friend WithEvents txtNotes As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
        Friend WithEvents lnkSiteWeb As ComponentFactory.Krypton.Toolkit.KryptonLinkLabel
        Friend WithEvents dGrid_Documents As GallaTor.Winforms.Krypton.Controls.DataGridView
        Friend WithEvents Col_NomDocument As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents Col_DateDebutValidite As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents Col_DateFinValidite As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents Col_CheminDocument As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents btnFermer As ComponentFactory.Krypton.Toolkit.KryptonButton
    End Class

End Namespace
