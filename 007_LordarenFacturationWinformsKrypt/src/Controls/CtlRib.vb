' Combines five Krypton text boxes, exposed as CodeBanque, CodeGuichet, NumeroCompte, CleRib and
' NomBanque, into one control whose height is pinned to the bank-name box. Each box's text is
' reached through a bindable string property, and any text change raises Changed. While the user
' types, a full box sends Tab to move on. Validation of the inner boxes is relayed upward, and
' Enabled switches all five boxes together.
Namespace Controls
    Partial Public NotInheritable Class CtlRib

        ''' <summary>
        ''' Raised on every text change in any box, including changes made through the string
        ''' properties, and before any automatic Tab is sent.
        ''' </summary>
        Public Event Changed As System.EventHandler
        Private Sub OnChanged(ByVal e As System.EventArgs)
            RaiseEvent Changed(Me, e)
        End Sub


        ''' <summary>
        ''' True only while OnResize is correcting the height, so the Resize raised by that
        ''' correction returns at once.
        ''' </summary>
        Private _Resizing As Boolean
        Public Sub New()
            Me.InitializeComponent()

            Me.Height = Me.Txt_NomBanque.Height + 1

            ' Validation of an inner box is relayed to this control's own Validating and
            ' Validated events while the focus stays in this control. A form handling those events
            ' then sees each box being left; when the focus leaves this control, the framework
            ' raises them itself, once.
            AddHandler Me.Txt_CodeBanque.Validating, AddressOf HandleValidating
            AddHandler Me.Txt_CodeGuichet.Validating, AddressOf HandleValidating
            AddHandler Me.Txt_NumCompte.Validating, AddressOf HandleValidating
            AddHandler Me.Txt_CleRib.Validating, AddressOf HandleValidating
            AddHandler Me.Txt_NomBanque.Validating, AddressOf HandleValidating

            AddHandler Me.Txt_CodeBanque.Validated, AddressOf HandleValidated
            AddHandler Me.Txt_CodeGuichet.Validated, AddressOf HandleValidated
            AddHandler Me.Txt_NumCompte.Validated, AddressOf HandleValidated
            AddHandler Me.Txt_CleRib.Validated, AddressOf HandleValidated
            AddHandler Me.Txt_NomBanque.Validated, AddressOf HandleValidated

            ' The height already matches at this point, so this call skips the correction and goes
            ' straight to the base OnResize, which lays out the control at its final size.
            Me.OnResize(System.EventArgs.Empty)
        End Sub


        ''' <summary>
        ''' Hides the inherited Enabled: the setter switches the five boxes but leaves the control
        ''' itself enabled, and the getter reports only Txt_CodeBanque.
        ''' </summary>
        Public Overloads Property Enabled As Boolean
            Get
                Return Me.Txt_CodeBanque.Enabled
            End Get
            Set(value As Boolean)
                Me.Txt_CodeBanque.Enabled = value
                Me.Txt_CodeGuichet.Enabled = value
                Me.Txt_NumCompte.Enabled = value
                Me.Txt_CleRib.Enabled = value
                Me.Txt_NomBanque.Enabled = value
            End Set
        End Property

        ''' <summary>
        ''' Any other height, from the designer or from docking, is overwritten with
        ''' Txt_NomBanque.Height + 1. The base OnResize, and so any Resize subscriber, runs only
        ''' when the height already matches.
        ''' </summary>
        Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
            If Me._Resizing Then Exit Sub
            If Me.Height <> Me.Txt_NomBanque.Height + 1 Then
                Me._Resizing = True
                Me.Height = Me.Txt_NomBanque.Height + 1
                Me._Resizing = False
            Else
                MyBase.OnResize(e)
            End If
        End Sub

        ''' <summary>
        ''' Each string property reads and writes its box's Text directly. DefaultValue "" keeps
        ''' empty values out of designer-generated code, and a set raises TextChanged and therefore
        ''' Changed.
        ''' </summary>
        <System.ComponentModel.Browsable(True), _
        System.ComponentModel.Category("Données"), _
        System.ComponentModel.DefaultValue(""), _
        System.ComponentModel.Bindable(True)> _
        Public Property CodeBanque() As String
            Get
                Return Me.Txt_CodeBanque.Text
            End Get
            Set(ByVal value As String)
                Me.Txt_CodeBanque.Text = value
            End Set
        End Property
        <System.ComponentModel.Browsable(True), _
        System.ComponentModel.Category("Données"), _
        System.ComponentModel.DefaultValue(""), _
        System.ComponentModel.Bindable(True)> _
        Public Property CodeGuichet() As String
            Get
                Return Me.Txt_CodeGuichet.Text
            End Get
            Set(ByVal value As String)
                Me.Txt_CodeGuichet.Text = value
            End Set
        End Property
        <System.ComponentModel.Browsable(True), _
        System.ComponentModel.Category("Données"), _
        System.ComponentModel.DefaultValue(""), _
        System.ComponentModel.Bindable(True)> _
        Public Property NumeroCompte() As String
            Get
                Return Me.Txt_NumCompte.Text
            End Get
            Set(ByVal value As String)
                Me.Txt_NumCompte.Text = value
            End Set
        End Property
        <System.ComponentModel.Browsable(True), _
       System.ComponentModel.Category("Données"), _
       System.ComponentModel.DefaultValue(""), _
       System.ComponentModel.Bindable(True)> _
       Public Property CleRib() As String
            Get
                Return Me.Txt_CleRib.Text
            End Get
            Set(ByVal value As String)
                Me.Txt_CleRib.Text = value
            End Set
        End Property
        <System.ComponentModel.Browsable(True), _
System.ComponentModel.Category("Données"), _
System.ComponentModel.DefaultValue(""), _
System.ComponentModel.Bindable(True)> _
        Public Property NomBanque() As String
            Get
                Return Me.Txt_NomBanque.Text
            End Get
            Set(ByVal value As String)
                Me.Txt_NomBanque.Text = value
            End Set
        End Property

        ''' <summary>
        ''' Selecting the whole content on focus makes typing replace the field. The TryCast skips
        ''' any sender that is not a KryptonTextBox.
        ''' </summary>
        Private Sub Textbox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
           Handles Txt_NomBanque.GotFocus _
         , Txt_CodeBanque.GotFocus _
         , Txt_CodeGuichet.GotFocus _
         , Txt_NumCompte.GotFocus _
         , Txt_CleRib.GotFocus

            Dim uc As ComponentFactory.Krypton.Toolkit.KryptonTextBox
            uc = TryCast(sender, ComponentFactory.Krypton.Toolkit.KryptonTextBox)
            If Not uc Is Nothing Then uc.SelectAll()
        End Sub
        Private Sub Textbox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles Txt_NomBanque.TextChanged _
          , Txt_CodeBanque.TextChanged _
          , Txt_CodeGuichet.TextChanged _
          , Txt_NumCompte.TextChanged _
          , Txt_CleRib.TextChanged

            Dim uc As ComponentFactory.Krypton.Toolkit.KryptonTextBox
            uc = TryCast(sender, ComponentFactory.Krypton.Toolkit.KryptonTextBox)
            If Not uc Is Nothing Then
                Me.OnChanged(e)
                ' When the trimmed text reaches MaxLength, Tab moves focus on; with MaxLength 5,
                ' the fifth typed character triggers it, but trailing spaces do not count. The
                ' focus test stops assignments made through the properties from moving focus.
                If uc.Text.Trim.Length >= uc.MaxLength And uc.TextBox.Focused Then
                    System.Windows.Forms.SendKeys.Send("{TAB}")
                End If
            End If

        End Sub

        ''' <summary>
        ''' The inner box's CancelEventArgs is passed on unchanged, so a handler that sets Cancel
        ''' cancels that box's validation and keeps the focus in it.
        ''' </summary>
        Private Sub HandleValidating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
            ' No active control: the focus leaves this control, which the framework validates next.
            If Me.ActiveControl IsNot Nothing Then Me.OnValidating(e)
        End Sub
        ''' <summary>
        ''' Uses the same ActiveControl test as HandleValidating, so Validated is relayed under the
        ''' same rule.
        ''' </summary>
        Private Sub HandleValidated(ByVal sender As Object, ByVal e As System.EventArgs)
            If Me.ActiveControl IsNot Nothing Then Me.OnValidated(e)
        End Sub

    End Class
End Namespace
