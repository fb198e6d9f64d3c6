Namespace Controls

    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
    Partial Class DepartementSelector

        'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
        <System.Diagnostics.DebuggerNonUserCode()>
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
        <System.Diagnostics.DebuggerStepThrough()>
        Private Sub InitializeComponent()
            Me.cmbDepartement = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
            CType(Me.cmbDepartement, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'cmbDepartement
            '
            Me.cmbDepartement.Dock = System.Windows.Forms.DockStyle.Fill
            Me.cmbDepartement.Font = New System.Drawing.Font("Arial", 8.25!)
            Me.cmbDepartement.Titre = "Dept."
            Me.cmbDepartement.Location = New System.Drawing.Point(0, 0)
            Me.cmbDepartement.MinimumSize = New System.Drawing.Size(80, 0)
            Me.cmbDepartement.Name = "cmbDepartement"
            Me.cmbDepartement.Size = New System.Drawing.Size(147, 21)
            Me.cmbDepartement.TabIndex = 3
            '
            'DepartementSelector
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Controle
            Me.Controls.Add(Me.cmbDepartement)
            Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Name = "DepartementSelector"
            Me.Size = New System.Drawing.Size(147, 21)
            CType(Me.cmbDepartement, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)

        End Sub

        Friend WithEvents cmbDepartement As GallaTor.Winforms.Krypton.Controls.LabeledComboBox

    End Class

End Namespace
