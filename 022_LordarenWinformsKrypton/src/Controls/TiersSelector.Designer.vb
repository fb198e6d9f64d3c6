Namespace Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TiersSelector
    Inherits GallaTor.Winforms.Krypton.Controls.KryptonUserControl

    Private _Disposed As Boolean = False

    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not _Disposed Then
            If disposing Then
                If components IsNot Nothing Then
                    components.Dispose()
                End If
            End If

            _Disposed = True
            MyBase.Dispose(disposing)
        End If
    End Sub

    'Requise par le Concepteur de composants
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur de composants
    'Elle peut être modifiée à l'aide du Concepteur de composants.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.txtNumTiers = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.txtEnteteNumero = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.ErrProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.lblEnteteNumero = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.dbbChoixTypeTiers = New ComponentFactory.Krypton.Toolkit.KryptonDropButton()
        Me.cmnuChoix = New ComponentFactory.Krypton.Toolkit.KryptonContextMenu()
        Me.KryptonContextMenuHeading1 = New ComponentFactory.Krypton.Toolkit.KryptonContextMenuHeading()
        Me.cmnuChoixItems = New ComponentFactory.Krypton.Toolkit.KryptonContextMenuItems()
        Me.cmnuChoixCheptel = New ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem()
        Me.cmnuChoixEntrepriseAgricole = New ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem()
        CType(Me.ErrProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtNumTiers
        '
        Me.txtNumTiers.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNumTiers.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtNumTiers.Location = New System.Drawing.Point(21, 0)
        Me.txtNumTiers.MaxLength = 12
        Me.txtNumTiers.Name = "txtNumTiers"
        Me.txtNumTiers.Size = New System.Drawing.Size(81, 20)
        Me.txtNumTiers.TabIndex = 2
        '
        'txtEnteteNumero
        '
        Me.txtEnteteNumero.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtEnteteNumero.Location = New System.Drawing.Point(0, 0)
        Me.txtEnteteNumero.Name = "txtEnteteNumero"
        Me.txtEnteteNumero.Size = New System.Drawing.Size(21, 20)
        Me.txtEnteteNumero.TabIndex = 1
        Me.txtEnteteNumero.TabStop = False
        Me.txtEnteteNumero.Text = "FR"
        '
        'ErrProvider
        '
        Me.ErrProvider.ContainerControl = Me
        '
        'lblEnteteNumero
        '
        Me.lblEnteteNumero.AutoSize = False
        Me.lblEnteteNumero.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblEnteteNumero.Location = New System.Drawing.Point(0, 0)
        Me.lblEnteteNumero.Name = "lblEnteteNumero"
        Me.lblEnteteNumero.Size = New System.Drawing.Size(30, 17)
        Me.lblEnteteNumero.TabIndex = 0
        Me.lblEnteteNumero.TabStop = False
        Me.lblEnteteNumero.Values.Text = "N°"
        '
        'dbbChoixTypeTiers
        '
        Me.dbbChoixTypeTiers.Dock = System.Windows.Forms.DockStyle.Right
        Me.dbbChoixTypeTiers.DropDownOrientation = ComponentFactory.Krypton.Toolkit.VisualOrientation.Right
        Me.dbbChoixTypeTiers.KryptonContextMenu = Me.cmnuChoix
        Me.dbbChoixTypeTiers.Location = New System.Drawing.Point(102, 0)
        Me.dbbChoixTypeTiers.Name = "dbbChoixTypeTiers"
        Me.dbbChoixTypeTiers.Size = New System.Drawing.Size(18, 17)
        Me.dbbChoixTypeTiers.Splitter = False
        Me.dbbChoixTypeTiers.TabIndex = 3
        Me.dbbChoixTypeTiers.TabStop = False
        Me.dbbChoixTypeTiers.Values.Text = ""
        '
        'cmnuChoix
        '
        Me.cmnuChoix.Items.AddRange(New ComponentFactory.Krypton.Toolkit.KryptonContextMenuItemBase() {Me.KryptonContextMenuHeading1, Me.cmnuChoixItems})
        '
        'KryptonContextMenuHeading1
        '
        Me.KryptonContextMenuHeading1.ExtraText = ""
        Me.KryptonContextMenuHeading1.Text = "Type de tiers"
        '
        'cmnuChoixItems
        '
        Me.cmnuChoixItems.Items.AddRange(New ComponentFactory.Krypton.Toolkit.KryptonContextMenuItemBase() {Me.cmnuChoixCheptel, Me.cmnuChoixEntrepriseAgricole})
        '
        'cmnuChoixCheptel
        '
        Me.cmnuChoixCheptel.CheckOnClick = True
        Me.cmnuChoixCheptel.Text = "Cheptel EDE"
        '
        'cmnuChoixEntrepriseAgricole
        '
        Me.cmnuChoixEntrepriseAgricole.Checked = True
        Me.cmnuChoixEntrepriseAgricole.CheckOnClick = True
        Me.cmnuChoixEntrepriseAgricole.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cmnuChoixEntrepriseAgricole.Text = "Entreprise BELLEMEX"
        '
        'TiersSelector
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.[Default]
        Me.Controls.Add(Me.dbbChoixTypeTiers)
        Me.Controls.Add(Me.txtNumTiers)
        Me.Controls.Add(Me.lblEnteteNumero)
        Me.Controls.Add(Me.txtEnteteNumero)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "TiersSelector"
        Me.Size = New System.Drawing.Size(120, 17)
        CType(Me.ErrProvider, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents txtNumTiers As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Private WithEvents txtEnteteNumero As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents ErrProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents lblEnteteNumero As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents dbbChoixTypeTiers As ComponentFactory.Krypton.Toolkit.KryptonDropButton
    Friend WithEvents cmnuChoix As ComponentFactory.Krypton.Toolkit.KryptonContextMenu
    Friend WithEvents KryptonContextMenuHeading1 As ComponentFactory.Krypton.Toolkit.KryptonContextMenuHeading
    Friend WithEvents cmnuChoixItems As ComponentFactory.Krypton.Toolkit.KryptonContextMenuItems
    Friend WithEvents cmnuChoixCheptel As ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem
    Friend WithEvents cmnuChoixEntrepriseAgricole As ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem
End Class
End Namespace
