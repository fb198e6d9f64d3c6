Namespace Forms.MajIC
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public NotInheritable Class ProcessSqlFile
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ProcessSqlFile))
        Me.ctlSqlFile = New GallaTor.Winforms.Krypton.Controls.LabeledOpenFileTextBox()
        Me.btnTraitement = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Btn_Quitter = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.TxtNbEnrParLot = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
        CType(Me.ctlSqlFile, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TxtNbEnrParLot, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ctlSqlFile
        '
        Me.ctlSqlFile.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlSqlFile.LabelText = "Fichier SQL à traiter"
        Me.ctlSqlFile.Location = New System.Drawing.Point(3, 86)
        Me.ctlSqlFile.Name = "ctlSqlFile"
        Me.ctlSqlFile.Size = New System.Drawing.Size(549, 19)
        Me.ctlSqlFile.TabIndex = 0
        '
        'btnTraitement
        '
        Me.btnTraitement.Location = New System.Drawing.Point(3, 112)
        Me.btnTraitement.Name = "btnTraitement"
        Me.btnTraitement.Size = New System.Drawing.Size(135, 27)
        Me.btnTraitement.TabIndex = 2
        Me.btnTraitement.Values.Text = "Lancer le traitement"
        '
        'Btn_Quitter
        '
        Me.Btn_Quitter.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btn_Quitter.Location = New System.Drawing.Point(472, 112)
        Me.Btn_Quitter.Name = "Btn_Quitter"
        Me.Btn_Quitter.Size = New System.Drawing.Size(80, 27)
        Me.Btn_Quitter.TabIndex = 3
        Me.Btn_Quitter.Values.Image = CType(resources.GetObject("Btn_Quitter.Values.Image"), System.Drawing.Image)
        Me.Btn_Quitter.Values.Text = "QUITTER"
        '
        'TxtNbEnrParLot
        '
        Me.TxtNbEnrParLot.ContentBackColor = System.Drawing.Color.Empty
        Me.TxtNbEnrParLot.ErrorContentBackColor = System.Drawing.Color.LightSalmon
        Me.TxtNbEnrParLot.ErrorTextColor = System.Drawing.Color.Red
        Me.TxtNbEnrParLot.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtNbEnrParLot.LabelText = "Nombre d'enregistrements traités dans un lot"
        Me.TxtNbEnrParLot.Location = New System.Drawing.Point(153, 115)
        Me.TxtNbEnrParLot.Margin = New System.Windows.Forms.Padding(0)
        Me.TxtNbEnrParLot.MaximumValue = New Decimal(New Integer() {9999999, 0, 0, 0})
        Me.TxtNbEnrParLot.MinimumValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.TxtNbEnrParLot.Name = "TxtNbEnrParLot"
        Me.TxtNbEnrParLot.ShowZero = True
        Me.TxtNbEnrParLot.Size = New System.Drawing.Size(301, 20)
        Me.TxtNbEnrParLot.TabIndex = 1
        Me.TxtNbEnrParLot.TabStop = False
        Me.TxtNbEnrParLot.TextColor = System.Drawing.Color.Empty
        Me.TxtNbEnrParLot.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'ProcessSqlFile
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BanniereTexte = "Choisissez le fichier à traiter pour lancer le traitement"
        Me.BanniereTitre = "Récupération d'un fichier SQL en erreur"
        Me.ClientSize = New System.Drawing.Size(558, 172)
        Me.Controls.Add(Me.TxtNbEnrParLot)
        Me.Controls.Add(Me.Btn_Quitter)
        Me.Controls.Add(Me.btnTraitement)
        Me.Controls.Add(Me.ctlSqlFile)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ProcessSqlFile"
        Me.ShowBanniere = True
        Me.ShowSizeGrip = False
        Me.ShowStatusStrip = True
        Me.Text = "Récupération d'un fichier SQL en erreur"
        Me.Controls.SetChildIndex(Me.ctlSqlFile, 0)
        Me.Controls.SetChildIndex(Me.btnTraitement, 0)
        Me.Controls.SetChildIndex(Me.Btn_Quitter, 0)
        Me.Controls.SetChildIndex(Me.TxtNbEnrParLot, 0)
        CType(Me.ctlSqlFile, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TxtNbEnrParLot, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ctlSqlFile As GallaTor.Winforms.Krypton.Controls.LabeledOpenFileTextBox
    Friend WithEvents btnTraitement As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents Btn_Quitter As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents TxtNbEnrParLot As GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox
End Class
End Namespace
