Namespace Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OrganismeSelector
    Inherits GallaTor.Winforms.Krypton.Controls.KryptonUserControl

    'Form redéfinit la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur de Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur de Windows Form
    'Elle peut être modifiée à l'aide du Concepteur de Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cmbOrganisme = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
        CType(Me.cmbOrganisme, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmbOrganisme
        '
        Me.cmbOrganisme.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmbOrganisme.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.cmbOrganisme.Titre = "Organisme"
        Me.cmbOrganisme.Location = New System.Drawing.Point(0, 0)
        Me.cmbOrganisme.MinimumSize = New System.Drawing.Size(70, 0)
        Me.cmbOrganisme.Name = "cmbOrganisme"
        Me.cmbOrganisme.Size = New System.Drawing.Size(147, 18)
        Me.cmbOrganisme.TabIndex = 3
        '
        'OrganismeSelector
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Panel
        Me.Controls.Add(Me.cmbOrganisme)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "OrganismeSelector"
        Me.Size = New System.Drawing.Size(147, 18)
        CType(Me.cmbOrganisme, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents cmbOrganisme As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
End Class
End Namespace
