Namespace Controls.Belterex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class BovinSelector
    Inherits GallaTor.Winforms.Krypton.Controls.KryptonUserControl

    'UserControl1 remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    ' REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    ' Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    ' Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        txtNumBovin = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        txtPaysBovin = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' txtNumBovin
        ' 
        txtNumBovin.Anchor = CType(AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right, AnchorStyles)
        txtNumBovin.Location = New Point(21, 0)
        txtNumBovin.MaxLength = 12
        txtNumBovin.Name = "txtNumBovin"
        txtNumBovin.Size = New Size(82, 17)
        txtNumBovin.TabIndex = 1
        ' 
        ' txtPaysBovin
        ' 
        txtPaysBovin.Location = New Point(0, 0)
        txtPaysBovin.Name = "txtPaysBovin"
        txtPaysBovin.Size = New Size(21, 17)
        txtPaysBovin.TabIndex = 0
        txtPaysBovin.TabStop = False
        txtPaysBovin.Text = "FR"
        ' 
        ' BovinSelector
        ' 
        AutoScaleDimensions = New SizeF(6.0F, 14.0F)
        AutoScaleMode = AutoScaleMode.Font
        Controls.Add(txtNumBovin)
        Controls.Add(txtPaysBovin)
        Font = New Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Name = "BovinSelector"
        Size = New Size(103, 17)
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()
    End Sub
    Private WithEvents txtNumBovin As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Private WithEvents txtPaysBovin As ComponentFactory.Krypton.Toolkit.KryptonTextBox
End Class
End Namespace
