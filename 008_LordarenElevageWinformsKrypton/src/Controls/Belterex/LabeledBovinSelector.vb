' Composite control that pairs an inner bovine selector (ctlBovin) with an optional title label
' (lblTitre) and keeps the whole control exactly one label high. Most properties forward to
' ctlBovin; after any setter that changes the label or the enabled flags, MajControl re-applies
' docking. ShowLabel and LabelText also call OnResize so the minimum width is recomputed at once.
' BovinChanged from the inner selector is re-raised with this control as sender.
Imports Lordaren.Elevage.Objets.Belterex
Namespace Controls.Belterex
<System.ComponentModel.Designer(GetType(Lordaren.Elevage.Winforms.Krypton.Controls.Belterex.Design.LabeledBovinSelectorDesigner))>
Public NotInheritable Class LabeledBovinSelector

#Region "Evenement"
    ''' <summary>
    ''' Bovin changé
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Event BovinChanged As EventHandler

    ''' <summary>
    ''' Envoyer juste l'event bovin changé
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OnBovinChanged(ByVal e As EventArgs)
        ' Subscribers get this control as sender rather than ctlBovin; the event arguments pass
        ' through unchanged.
        RaiseEvent BovinChanged(Me, e)
    End Sub
#End Region

#Region "Constructeur"
    Public Sub New()
        InitializeComponent()

        ' Must be set before MajControl runs, so the label starts visible and docked left.
        Me._ShowLabel = True
        MyBase.Enabled = True

        ' Pins the initial height to the label's height; OnResize keeps that height from then on.
        Me.Height = Me.lblTitre.Height

        Me.MajControl()
    End Sub

    ''' <summary>
    ''' Pour mettre le focus sur le control
    ''' </summary>
    ''' <remarks></remarks>
    Public Shadows Sub Focus()
        ' Shadows rather than overrides, so only calls made through a LabeledBovinSelector
        ' reference send focus to the inner selector; calls through a Control reference use the
        ' base Focus.
        Me.ctlBovin.Focus()
    End Sub

    ''' <summary>
    ''' Resize
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        MyBase.OnResize(e)

        ' Any height change is undone. Width has a floor: with a label 80 wide and a selector 120
        ' wide the control grows to at least 200, or to at least 120 when the label is hidden.
        ' Resizing here raises OnResize again, but the second pass finds both sizes already valid
        ' and stops.
        If Me.Height <> Me.lblTitre.Height Then Me.Height = Me.lblTitre.Height
        If Me._ShowLabel Then
            If Me.Width < Me.lblTitre.Width + Me.ctlBovin.Width Then Me.Width = Me.lblTitre.Width + Me.ctlBovin.Width
        Else
            If Me.Width < Me.ctlBovin.Width Then Me.Width = Me.ctlBovin.Width
        End If
    End Sub
#End Region

#Region "Propriétés"
    ''' <summary>
    ''' Toggles only the base control's Enabled state; the inner selector's own flags are left as
    ''' they are.
    ''' </summary>
    <Obsolete("Utiliser PaysBovinEnabled et NumeroBovinEnabled à la place de Enabled.")>
    Public Shadows Property Enabled As Boolean
        Get
            Return MyBase.Enabled
        End Get
        Set(value As Boolean)
            MyBase.Enabled = value
        End Set
    End Property

    ''' <summary>
    ''' Si le paysBovin est utilisable
    ''' </summary>
    <System.ComponentModel.BrowsableAttribute(True),
     System.ComponentModel.CategoryAttribute("Apparence"),
     System.ComponentModel.DefaultValueAttribute(True),
     System.ComponentModel.Bindable(True)>
    Public Property PaysBovinEnabled As Boolean
        Get
            Return Me.ctlBovin.PaysBovinEnabled
        End Get
        Set(value As Boolean)
            Me.ctlBovin.PaysBovinEnabled = value
            ' MajControl does not read the enabled flags; this call only re-applies the docking.
            Me.MajControl()
        End Set
    End Property

    ''' <summary>
    ''' Si le NumeroBovin est utilisable
    ''' </summary>
    <System.ComponentModel.BrowsableAttribute(True),
     System.ComponentModel.CategoryAttribute("Apparence"),
     System.ComponentModel.DefaultValueAttribute(True),
     System.ComponentModel.Bindable(True)>
    Public Property NumeroBovinEnabled As Boolean
        Get
            Return Me.ctlBovin.NumeroBovinEnabled
        End Get
        Set(value As Boolean)
            Me.ctlBovin.NumeroBovinEnabled = value
            Me.MajControl()
        End Set
    End Property

    Private _ShowLabel As Boolean
    ''' <summary>
    ''' Affichage du label
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.BrowsableAttribute(True),
     System.ComponentModel.CategoryAttribute("Apparence"),
     System.ComponentModel.DefaultValueAttribute(True),
     System.ComponentModel.Bindable(True)>
    Public Property ShowLabel As Boolean
        Get
            Return Me._ShowLabel
        End Get
        Set(ByVal Value As Boolean)
            Me._ShowLabel = Value
            Me.MajControl()
            ' Called directly because changing the label may alter the minimum width even though
            ' no resize event occurred.
            Me.OnResize(EventArgs.Empty)
        End Set
    End Property

    ''' <summary>
    ''' Texte du label
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.BrowsableAttribute(True),
     System.ComponentModel.CategoryAttribute("Apparence"),
     System.ComponentModel.DefaultValueAttribute("Label"),
     System.ComponentModel.Bindable(True)>
    Public Property LabelText As String
        Get
            Return Me.lblTitre.Text
        End Get
        Set(ByVal Value As String)
            Me.lblTitre.Text = Value
            Me.MajControl()
            Me.OnResize(EventArgs.Empty)
        End Set
    End Property

    ''' <summary>
    ''' Retourne l'identifiantBovin (null si rien)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False),
    System.ComponentModel.Category("Bovin"),
    System.ComponentModel.Bindable(True)>
    Public Property Bovin As IdentifiantBovin
        Get
            Return Me.ctlBovin.Bovin
        End Get
        Set(ByVal Value As IdentifiantBovin)
            ' Nothing is raised here; BovinChanged reaches callers only if ctlBovin raises its own
            ' event.
            Me.ctlBovin.Bovin = Value
        End Set
    End Property

    ''' <summary>
    ''' Reset du bovin
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ResetBovin()
        Me.ctlBovin.ResetBovin()
    End Sub
#End Region

    ''' <summary>
    ''' ctlBovin is docked Fill in both branches. When the label is docked Left, the selector takes
    ''' the remaining width; when the label is hidden and undocked, the selector takes all of it.
    ''' </summary>
    Private Sub MajControl()
        If Me._ShowLabel Then
            Me.lblTitre.Dock = System.Windows.Forms.DockStyle.Left
            Me.lblTitre.Visible = True

            Me.ctlBovin.Dock = DockStyle.Fill
        Else
            Me.lblTitre.Dock = System.Windows.Forms.DockStyle.None
            Me.lblTitre.Visible = False

            Me.ctlBovin.Dock = DockStyle.Fill
        End If
    End Sub

#Region "Evenement"
    ''' <summary>
    ''' Evenement changement de bovin
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ctlBovin_Bovinchanged(sender As Object, e As EventArgs) Handles ctlBovin.BovinChanged
        Me.OnBovinChanged(e)
    End Sub
#End Region
End Class
End Namespace
