Namespace Forms.Compta
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public NotInheritable Class CreerDemFact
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
        lblResume = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        txtLibelleObjet = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        txtObservations = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        cmbMois = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
        dtEcheance = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
        Btn_Creer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Btn_Fermer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        CType(KryptonGroup1, ComponentModel.ISupportInitialize).BeginInit()
        CType(KryptonGroup1.Panel, ComponentModel.ISupportInitialize).BeginInit()
        KryptonGroup1.Panel.SuspendLayout()
        KryptonGroup1.SuspendLayout()
        CType(txtLibelleObjet, ComponentModel.ISupportInitialize).BeginInit()
        CType(txtObservations, ComponentModel.ISupportInitialize).BeginInit()
        CType(cmbMois, ComponentModel.ISupportInitialize).BeginInit()
        CType(dtEcheance, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' KryptonGroup1
        ' 
        KryptonGroup1.Dock = DockStyle.Fill
        KryptonGroup1.Name = "KryptonGroup1"
        KryptonGroup1.Panel.Controls.Add(lblResume)
        KryptonGroup1.Panel.Controls.Add(txtLibelleObjet)
        KryptonGroup1.Panel.Controls.Add(txtObservations)
        KryptonGroup1.Panel.Controls.Add(cmbMois)
        KryptonGroup1.Panel.Controls.Add(dtEcheance)
        KryptonGroup1.Panel.Controls.Add(Btn_Creer)
        KryptonGroup1.Panel.Controls.Add(Btn_Fermer)
        KryptonGroup1.TabIndex = 0
        ' 
        ' lblResume
        ' 
        lblResume.AutoSize = False
        lblResume.Location = New Point(8, 8)
        lblResume.Name = "lblResume"
        lblResume.Size = New Size(460, 36)
        lblResume.TabIndex = 0
        ' 
        ' txtLibelleObjet
        ' 
        txtLibelleObjet.LabelText = "Objet"
        txtLibelleObjet.Location = New Point(8, 52)
        txtLibelleObjet.MaxLength = 100
        txtLibelleObjet.Name = "txtLibelleObjet"
        txtLibelleObjet.Size = New Size(460, 20)
        txtLibelleObjet.TabIndex = 1
        ' 
        ' txtObservations
        ' 
        txtObservations.LabelText = "Observations"
        txtObservations.Location = New Point(8, 78)
        txtObservations.MaxLength = 255
        txtObservations.Name = "txtObservations"
        txtObservations.Size = New Size(460, 20)
        txtObservations.TabIndex = 2
        ' 
        ' cmbMois
        ' 
        cmbMois.Location = New Point(8, 104)
        cmbMois.Name = "cmbMois"
        cmbMois.Size = New Size(220, 21)
        cmbMois.TabIndex = 3
        cmbMois.Titre = "Mois"
        ' 
        ' dtEcheance
        ' 
        dtEcheance.LabelText = "Echéance"
        dtEcheance.Location = New Point(248, 104)
        dtEcheance.MaxDate = New Date(9998, 12, 31, 0, 0, 0, 0)
        dtEcheance.MinDate = New Date(1753, 1, 1, 0, 0, 0, 0)
        dtEcheance.Name = "dtEcheance"
        dtEcheance.Size = New Size(220, 20)
        dtEcheance.TabIndex = 4
        ' 
        ' Btn_Creer
        ' 
        Btn_Creer.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Btn_Creer.Location = New Point(258, 140)
        Btn_Creer.Name = "Btn_Creer"
        Btn_Creer.Size = New Size(100, 28)
        Btn_Creer.TabIndex = 5
        Btn_Creer.Values.Text = "Créer"
        ' 
        ' Btn_Fermer
        ' 
        Btn_Fermer.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Btn_Fermer.Location = New Point(368, 140)
        Btn_Fermer.Name = "Btn_Fermer"
        Btn_Fermer.Size = New Size(100, 28)
        Btn_Fermer.TabIndex = 6
        Btn_Fermer.Values.Text = "Fermer"
        ' 
        ' CreerDemFact
        ' 
        AutoScaleDimensions = New SizeF(6.0F, 13.0F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(476, 176)
        Controls.Add(KryptonGroup1)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        Name = "CreerDemFact"
        ShowStatusStrip = True
        Text = "Facturation - Création d'une demande de facturation"
        CType(KryptonGroup1.Panel, ComponentModel.ISupportInitialize).EndInit()
        KryptonGroup1.Panel.ResumeLayout(False)
        CType(KryptonGroup1, ComponentModel.ISupportInitialize).EndInit()
        KryptonGroup1.ResumeLayout(False)
        CType(txtLibelleObjet, ComponentModel.ISupportInitialize).EndInit()
        CType(txtObservations, ComponentModel.ISupportInitialize).EndInit()
        CType(cmbMois, ComponentModel.ISupportInitialize).EndInit()
        CType(dtEcheance, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)

    End Sub

    Private WithEvents KryptonGroup1 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents lblResume As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents txtLibelleObjet As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents txtObservations As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents cmbMois As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
    Private WithEvents dtEcheance As GallaTor.Winforms.Krypton.Controls.LabeledDateSelector
    Private WithEvents Btn_Creer As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Btn_Fermer As ComponentFactory.Krypton.Toolkit.KryptonButton
End Class
End Namespace
