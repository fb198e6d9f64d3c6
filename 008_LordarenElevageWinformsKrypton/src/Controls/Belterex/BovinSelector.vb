' Pairs a country-code text box with a national-number text box to edit one IdentifiantBovin held
' in _Bovin, and raises BovinChanged when the user's edit alters it. Keystrokes are filtered and
' upper-cased as they are typed. Focus moves on by a sent TAB once a box is full. Each box's Leave
' handler rebuilds _Bovin from the trimmed text. Every path that changes _Bovin ends in
' MajControl, which recomputes the number length from the country, truncates the number, writes
' both boxes back, and raises the event only if a Leave handler set _RaiseChangedEvent.
Namespace Controls.Belterex
<System.ComponentModel.Designer(GetType(Design.BovinSelectorDesigner))>
Public NotInheritable Class BovinSelector
    Inherits GallaTor.Winforms.Krypton.Controls.KryptonUserControl

    ''' <summary>
    ''' Déclenché lorsque le code pays ou le numéro du bovin choisi change
    ''' </summary>
    ''' <param name="sender">Déclenchant de l'evenement</param>
    ''' <param name="e">arguments</param>
    Public Event BovinChanged As EventHandler

    ''' <summary>
    ''' Raises BovinChanged with this control as sender; MajControl is its only caller.
    ''' </summary>
    Private Sub OnBovinChanged(e As EventArgs)
        RaiseEvent BovinChanged(Me, e)
    End Sub

    ''' <summary>
    ''' The height is pinned to the country box so the control stays one text line tall.
    ''' AllowLetterInNumBovin starts False, so txtNumBovin rejects typed letters until it is set.
    ''' </summary>
    Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        MyBase.Height = txtPaysBovin.Height
        AllowLetterInNumBovin = False
    End Sub
    ''' <summary>
    ''' Undoes any change of height, so a layout or the designer can only change the width. The
    ''' inequality test stops the recursion, because setting Height raises OnResize again.
    ''' </summary>
    Protected Overrides Sub OnResize(e As EventArgs)
        MyBase.OnResize(e)
        If MyBase.Height <> txtPaysBovin.Height Then
            MyBase.Height = txtPaysBovin.Height
        End If
    End Sub
#Region "Propriétés Externes"

    ''' <summary>
    ''' Read by txtNumBovin_KeyPress: while False, typed letters are discarded.
    ''' </summary>
    Public Property AllowLetterInNumBovin() As Boolean

    Public Property PaysBovinEnabled() As Boolean
        Get
            Return Me.txtPaysBovin.Enabled
        End Get
        Set(ByVal value As Boolean)
            Me.txtPaysBovin.Enabled = value
        End Set
    End Property

    Public Property NumeroBovinEnabled() As Boolean
        Get
            Return Me.txtNumBovin.Enabled
        End Get
        Set(ByVal value As Boolean)
            Me.txtNumBovin.Enabled = value
        End Set
    End Property

#End Region


#Region "Proprietés Internes"

    ''' <summary>
    ''' Starts as country FR with an empty number, which is the same value ResetBovin restores.
    ''' </summary>
    Private _Bovin As New Objets.Belterex.IdentifiantBovin("FR", String.Empty)
    ''' <summary>
    ''' The setter replaces Nothing with a parameterless IdentifiantBovin; otherwise it stores
    ''' Value.Copy rather than Value itself. It then calls MajControl to refresh both boxes.
    ''' </summary>
    Public Property Bovin() As Objets.Belterex.IdentifiantBovin
        Get
            Return Me._Bovin
        End Get
        Set(ByVal Value As Objets.Belterex.IdentifiantBovin)
            Me._Bovin = If(Value Is Nothing, New Objets.Belterex.IdentifiantBovin(), Value.Copy)
            MajControl()
        End Set
    End Property

    ''' <summary>
    ''' Derived by MajControl from the country: 10 for FR and 12 for any other code. It has no
    ''' setter, so it can change only through the country.
    ''' </summary>
    Private _MaxLength As Integer = 10
    Public ReadOnly Property MaxLength() As Integer
        Get
            Return Me._MaxLength
        End Get
    End Property

    ''' <summary>
    ''' Marks that a Leave handler changed _Bovin and that MajControl still has to raise
    ''' BovinChanged.
    ''' </summary>
    Private _RaiseChangedEvent As Boolean = False

#End Region

    Private Sub txtPaysBovin_Enter(sender As Object, e As EventArgs) Handles txtPaysBovin.Enter
        Me.txtPaysBovin.SelectAll()
    End Sub

    ''' <summary>
    ''' The trimmed text is compared with the current code, so leaving the box without a change
    ''' keeps the event silent. MajControl runs either way, to write back the trimmed text and
    ''' recompute the number length for the new country.
    ''' </summary>
    Private Sub txtPaysBovin_Leave(sender As Object, e As EventArgs) Handles txtPaysBovin.Leave
        If Me._Bovin.CodePays <> Me.txtPaysBovin.Text.Trim Then
            Me._RaiseChangedEvent = True
            Me._Bovin = New Objets.Belterex.IdentifiantBovin(txtPaysBovin.Text.Trim, Me._Bovin.NumeroNational)
        End If
        MajControl()
    End Sub

    ''' <summary>
    ''' Discards digits, punctuation, symbols and whitespace. Other characters, such as letters and
    ''' backspace, pass through and are upper-cased with the current culture.
    ''' </summary>
    Private Sub txtPaysBovin_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtPaysBovin.KeyPress
        If Char.IsDigit(e.KeyChar) Or Char.IsPunctuation(e.KeyChar) Or Char.IsSymbol(e.KeyChar) Or Char.IsWhiteSpace(e.KeyChar) Then
            e.Handled = True
        End If
        e.KeyChar = Char.ToUpper(e.KeyChar, System.Globalization.CultureInfo.CurrentCulture)
    End Sub

    ''' <summary>
    ''' After two characters are typed, a TAB keystroke moves focus to the next control. The Focused
    ''' test keeps text written in code while the box lacks focus from sending TAB.
    ''' </summary>
    Private Sub txtPaysBovin_TextChanged(sender As Object, e As EventArgs) Handles txtPaysBovin.TextChanged
        If txtPaysBovin.Text.Length >= 2 And txtPaysBovin.Focused Then
            System.Windows.Forms.SendKeys.Send("{TAB}")
        End If
    End Sub

    Private Sub txtNumBovin_Enter(sender As Object, e As EventArgs) Handles txtNumBovin.Enter
        Me.txtNumBovin.SelectAll()
    End Sub

    ''' <summary>
    ''' Follows the same rule as the country box: a trimmed text that differs from NumeroNational
    ''' builds a new IdentifiantBovin with the current CodePays, and sets the flag before MajControl
    ''' runs.
    ''' </summary>
    Private Sub txtNumBovin_Leave(sender As Object, e As EventArgs) Handles txtNumBovin.Leave
        If Me._Bovin.NumeroNational <> Me.txtNumBovin.Text.Trim Then
            Me._RaiseChangedEvent = True
            Me._Bovin = New Objets.Belterex.IdentifiantBovin(Me._Bovin.CodePays, txtNumBovin.Text.Trim)
        End If
        MajControl()
    End Sub

    Private Sub txtNumBovin_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtNumBovin.KeyPress
        ' Letters are discarded only while AllowLetterInNumBovin is False; punctuation, symbols
        ' and whitespace are discarded every time.
        If (Char.IsLetter(e.KeyChar) And Not (AllowLetterInNumBovin)) Or Char.IsPunctuation(e.KeyChar) Or Char.IsSymbol(e.KeyChar) Or Char.IsWhiteSpace(e.KeyChar) Then
            e.Handled = True
        End If
        e.KeyChar = Char.ToUpper(e.KeyChar, System.Globalization.CultureInfo.CurrentCulture)
    End Sub

    ''' <summary>
    ''' The auto-advance threshold follows _MaxLength: 10 characters for FR, 12 for any other
    ''' country.
    ''' </summary>
    Private Sub txtNumBovin_TextChanged(sender As Object, e As EventArgs) Handles txtNumBovin.TextChanged
        If txtNumBovin.Text.Length >= Me._MaxLength And txtNumBovin.Focused Then
            System.Windows.Forms.SendKeys.Send("{TAB}")
        End If
    End Sub
    ''' <summary>
    ''' txtNumBovin.MaxLength only limits typing, and text set in code can be longer, so the number
    ''' is truncated here. For example, CodePays BE with a 14-character number gives _MaxLength 12,
    ''' and _Bovin is rebuilt with the first 12 characters. The test is an exact match against FR.
    ''' </summary>
    Private Sub MajControl()
        Me._MaxLength = If(Me._Bovin.CodePays = "FR", 10, 12)
        txtNumBovin.MaxLength = Me._MaxLength
        txtPaysBovin.Text = Me._Bovin.CodePays

        If Me._Bovin.NumeroNational.Length > Me._MaxLength Then
            Me._Bovin = New Objets.Belterex.IdentifiantBovin(Me._Bovin.CodePays, Me._Bovin.NumeroNational.Substring(0, Me._MaxLength))
        End If
        txtNumBovin.Text = Me._Bovin.NumeroNational
        ' Only the Leave handlers set the flag, so assigning Bovin or calling ResetBovin never
        ' raises BovinChanged. The flag is cleared before each raise, so a handler that assigns
        ' Bovin or calls ResetBovin does not raise it again.
        If Me._RaiseChangedEvent Then
            Me._RaiseChangedEvent = False
            OnBovinChanged(System.EventArgs.Empty)
        End If
    End Sub

    ''' <summary>
    ''' Restores the FR and empty-number default, refreshes both boxes, and puts focus in the number
    ''' box so entry can start at once.
    ''' </summary>
    Public Sub ResetBovin()
        Me._Bovin = New Objets.Belterex.IdentifiantBovin("FR", String.Empty)
        MajControl()
        Me.txtNumBovin.Focus()
    End Sub
End Class
End Namespace
