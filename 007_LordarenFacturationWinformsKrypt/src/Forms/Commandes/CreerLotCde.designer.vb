Namespace Forms.Commandes
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CreerLotCde
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CreerLotCde))
        Me.Ctl_MajLotCde = New Lordaren.Facturation.Winforms.Krypton.Controls.CtlMajLotCde()
        CType(Me.Ctl_MajLotCde, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Ctl_MajLotCde
        '
        Me.Ctl_MajLotCde.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Ctl_MajLotCde.Location = New System.Drawing.Point(5, 84)
        Me.Ctl_MajLotCde.Name = "Ctl_MajLotCde"
        Me.Ctl_MajLotCde.Size = New System.Drawing.Size(489, 144)
        Me.Ctl_MajLotCde.TabIndex = 0
        '
        'CreerLotCde
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BanniereImage = CType(resources.GetObject("$this.BanniereImage"), System.Drawing.Image)
        Me.BanniereTexte = "Veuillez entrer les caractéristiques du lot de commandes que vous souhaitez créer." & _
    ""
        Me.BanniereTitre = "Création d'un nouveau lot de commandes"
        Me.ClientSize = New System.Drawing.Size(498, 253)
        Me.Controls.Add(Me.Ctl_MajLotCde)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CreerLotCde"
        Me.ShowBanniere = True
        Me.ShowSizeGrip = False
        Me.ShowStatusStrip = True
        Me.Text = "Créer un nouveau lot de commandes"
        Me.Controls.SetChildIndex(Me.Ctl_MajLotCde, 0)
        CType(Me.Ctl_MajLotCde, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private WithEvents Ctl_MajLotCde As Lordaren.Facturation.Winforms.Krypton.Controls.CtlMajLotCde

End Class
End Namespace
