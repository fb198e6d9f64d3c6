<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FMain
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FMain))
        Me.panDatabases = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.btnQuitter = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.btnSyncTypeDroits = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.btnGestionProfils = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.btnGestionUsers = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        CType(Me.panDatabases, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'panDatabases
        '
        Me.panDatabases.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.panDatabases.AutoScroll = True
        Me.panDatabases.Location = New System.Drawing.Point(3, 86)
        Me.panDatabases.Name = "panDatabases"
        Me.panDatabases.Size = New System.Drawing.Size(781, 615)
        Me.panDatabases.TabIndex = 2
        '
        'btnQuitter
        '
        Me.btnQuitter.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnQuitter.Location = New System.Drawing.Point(691, 707)
        Me.btnQuitter.Name = "btnQuitter"
        Me.btnQuitter.Size = New System.Drawing.Size(93, 29)
        Me.btnQuitter.TabIndex = 3
        Me.btnQuitter.Values.Image = CType(resources.GetObject("btnQuitter.Values.Image"), System.Drawing.Image)
        Me.btnQuitter.Values.Text = "Quitter"
        '
        'btnSyncTypeDroits
        '
        Me.btnSyncTypeDroits.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSyncTypeDroits.Location = New System.Drawing.Point(323, 707)
        Me.btnSyncTypeDroits.Name = "btnSyncTypeDroits"
        Me.btnSyncTypeDroits.Size = New System.Drawing.Size(208, 27)
        Me.btnSyncTypeDroits.TabIndex = 16
        Me.btnSyncTypeDroits.Values.Image = CType(resources.GetObject("btnSyncTypeDroits.Values.Image"), System.Drawing.Image)
        Me.btnSyncTypeDroits.Values.Text = "Synchroniser les types de droits"
        '
        'btnGestionProfils
        '
        Me.btnGestionProfils.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnGestionProfils.Location = New System.Drawing.Point(168, 707)
        Me.btnGestionProfils.Name = "btnGestionProfils"
        Me.btnGestionProfils.Size = New System.Drawing.Size(149, 27)
        Me.btnGestionProfils.TabIndex = 15
        Me.btnGestionProfils.Values.Image = CType(resources.GetObject("btnGestionProfils.Values.Image"), System.Drawing.Image)
        Me.btnGestionProfils.Values.Text = "Gestion des profils"
        '
        'btnGestionUsers
        '
        Me.btnGestionUsers.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnGestionUsers.Location = New System.Drawing.Point(3, 707)
        Me.btnGestionUsers.Name = "btnGestionUsers"
        Me.btnGestionUsers.Size = New System.Drawing.Size(159, 27)
        Me.btnGestionUsers.TabIndex = 14
        Me.btnGestionUsers.Values.Image = CType(resources.GetObject("btnGestionUsers.Values.Image"), System.Drawing.Image)
        Me.btnGestionUsers.Values.Text = "Gestion des utilisateurs"
        '
        'FMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BanniereImage = CType(resources.GetObject("$this.BanniereImage"), System.Drawing.Image)
        Me.BanniereTexte = resources.GetString("$this.BanniereTexte")
        Me.BanniereTitre = "Programme de mise à jour des bases de données"
        Me.ClientSize = New System.Drawing.Size(784, 761)
        Me.Controls.Add(Me.btnSyncTypeDroits)
        Me.Controls.Add(Me.btnGestionProfils)
        Me.Controls.Add(Me.btnGestionUsers)
        Me.Controls.Add(Me.panDatabases)
        Me.Controls.Add(Me.btnQuitter)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fMain"
        Me.ShowBanniere = True
        Me.ShowStatusStrip = True
        Me.Text = "DBUpdater - Mise à jour des bases de données"
        Me.Controls.SetChildIndex(Me.btnQuitter, 0)
        Me.Controls.SetChildIndex(Me.panDatabases, 0)
        Me.Controls.SetChildIndex(Me.btnGestionUsers, 0)
        Me.Controls.SetChildIndex(Me.btnGestionProfils, 0)
        Me.Controls.SetChildIndex(Me.btnSyncTypeDroits, 0)
        CType(Me.panDatabases, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents panDatabases As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Friend WithEvents btnQuitter As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents btnSyncTypeDroits As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents btnGestionProfils As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents btnGestionUsers As ComponentFactory.Krypton.Toolkit.KryptonButton

End Class
