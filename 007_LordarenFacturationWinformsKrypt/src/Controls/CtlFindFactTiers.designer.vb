Namespace Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CtlFindFactTiers
    Inherits GallaTor.Winforms.Krypton.Controls.KryptonUserControl

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CtlFindFactTiers))
        Me.Btn_Rechercher = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.txtNumFact = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.rdoNumFact = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.rdoTiers = New ComponentFactory.Krypton.Toolkit.KryptonRadioButton()
        Me.ctlTiers = New Lordaren.Winforms.Krypton.Controls.TiersSelector()
        Me.ctlOrganisme = New Lordaren.Winforms.Krypton.Controls.OrganismeSelector()
        Me.ctlAnnee = New GallaTor.Winforms.Krypton.Controls.AnneeSelector()
        CType(Me.ctlTiers, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ctlOrganisme, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ctlAnnee, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Btn_Rechercher
        '
        Me.Btn_Rechercher.Enabled = False
        Me.Btn_Rechercher.Location = New System.Drawing.Point(93, 55)
        Me.Btn_Rechercher.Name = "Btn_Rechercher"
        Me.Btn_Rechercher.Size = New System.Drawing.Size(108, 24)
        Me.Btn_Rechercher.TabIndex = 6
        Me.Btn_Rechercher.Values.Image = CType(resources.GetObject("Btn_Rechercher.Values.Image"), System.Drawing.Image)
        Me.Btn_Rechercher.Values.Text = "Rechercher"
        '
        'txtNumFact
        '
        Me.txtNumFact.Location = New System.Drawing.Point(40, 29)
        Me.txtNumFact.MaxLength = 4
        Me.txtNumFact.Name = "txtNumFact"
        Me.txtNumFact.Size = New System.Drawing.Size(31, 20)
        Me.txtNumFact.TabIndex = 3
        '
        'rdoNumFact
        '
        Me.rdoNumFact.Location = New System.Drawing.Point(3, 31)
        Me.rdoNumFact.Name = "rdoNumFact"
        Me.rdoNumFact.Size = New System.Drawing.Size(33, 16)
        Me.rdoNumFact.TabIndex = 2
        Me.rdoNumFact.TabStop = False
        Me.rdoNumFact.Values.Text = "n°"
        '
        'rdoTiers
        '
        Me.rdoTiers.Checked = True
        Me.rdoTiers.Location = New System.Drawing.Point(3, 5)
        Me.rdoTiers.Name = "rdoTiers"
        Me.rdoTiers.Size = New System.Drawing.Size(47, 16)
        Me.rdoTiers.TabIndex = 0
        Me.rdoTiers.TabStop = False
        Me.rdoTiers.Values.Text = "Tiers"
        '
        'ctlTiers
        '
        Me.ctlTiers.AutoLoadTiers = False
        Me.ctlTiers.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlTiers.Location = New System.Drawing.Point(56, 4)
        Me.ctlTiers.MaxLength = 8
        Me.ctlTiers.Name = "ctlTiers"
        Me.ctlTiers.NumeroTiers = CType(resources.GetObject("ctlTiers.NumeroTiers"), Lordaren.InterServices.Objets.IdentifiantTiers)
        Me.ctlTiers.Size = New System.Drawing.Size(145, 20)
        Me.ctlTiers.TabIndex = 1
        '
        'ctlOrganisme
        '
        Me.ctlOrganisme.Comptabilite = Nothing
        Me.ctlOrganisme.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlOrganisme.LoadMode = Lordaren.Winforms.Krypton.Controls.CtlOrganismeLoadMode.UtiliserContexteSecurite
        Me.ctlOrganisme.Location = New System.Drawing.Point(131, 29)
        Me.ctlOrganisme.Name = "ctlOrganisme"
        Me.ctlOrganisme.Organisme = Nothing
        Me.ctlOrganisme.ShowLabel = False
        Me.ctlOrganisme.Size = New System.Drawing.Size(70, 18)
        Me.ctlOrganisme.TabIndex = 5
        Me.ctlOrganisme.TabStop = False
        '
        'ctlAnnee
        '
        Me.ctlAnnee.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlAnnee.Location = New System.Drawing.Point(77, 29)
        Me.ctlAnnee.Name = "ctlAnnee"
        Me.ctlAnnee.ShowLabel = False
        Me.ctlAnnee.Size = New System.Drawing.Size(54, 18)
        Me.ctlAnnee.TabIndex = 4
        Me.ctlAnnee.TabStop = False
        Me.ctlAnnee.Titre = Nothing
        '
        'CtlFindFactTiers
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Normal
        Me.Controls.Add(Me.ctlAnnee)
        Me.Controls.Add(Me.ctlOrganisme)
        Me.Controls.Add(Me.Btn_Rechercher)
        Me.Controls.Add(Me.ctlTiers)
        Me.Controls.Add(Me.rdoTiers)
        Me.Controls.Add(Me.txtNumFact)
        Me.Controls.Add(Me.rdoNumFact)
        Me.Name = "CtlFindFactTiers"
        Me.Size = New System.Drawing.Size(207, 85)
        CType(Me.ctlTiers, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ctlOrganisme, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ctlAnnee, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents rdoTiers As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
    Private WithEvents ctlTiers As Lordaren.Winforms.Krypton.Controls.TiersSelector
    Private WithEvents txtNumFact As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Private WithEvents Btn_Rechercher As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents rdoNumFact As ComponentFactory.Krypton.Toolkit.KryptonRadioButton
    Private WithEvents ctlOrganisme As Lordaren.Winforms.Krypton.Controls.OrganismeSelector
    Private WithEvents ctlAnnee As GallaTor.Winforms.Krypton.Controls.AnneeSelector

End Class
End Namespace
