Namespace GallaTor.Winforms.Krypton.Controls

    ''' <summary>
    ''' A text box for a decimal number with its caption on the left. The value is kept between
    ''' <see cref="MinimumValue"/> and <see cref="MaximumValue"/> with at most
    ''' <see cref="MaximumDecimales"/> decimals; an entry that is no number shows in the error colours.
    ''' </summary>
    Public Class LabeledDecimalTextBox
        Inherits KryptonUserControl

        Private ReadOnly _Label As Label
        Private ReadOnly _TextBox As TextBox
        ''' <summary>
        ''' _Value always holds the bounded, rounded number; the text box holds only its display.
        ''' </summary>
        Private _Value As Decimal
        Private _MinimumValue As Decimal = Decimal.MinValue
        Private _MaximumValue As Decimal = Decimal.MaxValue
        Private _MaximumDecimales As Integer = 2
        Private _ShowZero As Boolean = True
        Private _ContentBackColor As Color = SystemColors.Window
        Private _TextColor As Color = SystemColors.WindowText

        Public Event ValueChanged As EventHandler

        Public Sub New()
            _TextBox = New TextBox With {.Dock = DockStyle.Fill, .TextAlign = HorizontalAlignment.Right, .BorderStyle = BorderStyle.FixedSingle}
            _Label = New Label With {.Dock = DockStyle.Left, .AutoSize = True, .TextAlign = ContentAlignment.MiddleLeft}
            ' The Fill text box is added before the Left label so the label docks first and the
            ' box fills the rest.
            Controls.Add(_TextBox)
            Controls.Add(_Label)
            ' Leaving the box reads the entry through Validate; its result is dropped and the
            ' event is not cancelled, so focus can leave an entry that is no number.
            AddHandler _TextBox.Validating, Sub(s, e) Validate()
            ' Key presses in the inner box are raised as this control's KeyPress with the same
            ' event args, so a handler that sets Handled blocks the key in the box.
            AddHandler _TextBox.KeyPress, Sub(s, e) OnKeyPress(e)
            Size = New Size(150, 20)
            ShowValue()
        End Sub

        Public Property LabelText As String
            Get
                Return _Label.Text
            End Get
            Set(value As String)
                _Label.Text = value
            End Set
        End Property

        <Bindable(True)>
        Public Property Value As Decimal
            Get
                Return _Value
            End Get
            Set(value As Decimal)
                ' Bounding and rounding are shared with DecimalTextBox: bounds 0..10 with 2
                ' decimals turn 10.5 into 10 and 3.14159 into 3.14.
                Dim v As Decimal = DecimalTextBox.BoundValue(value, _MinimumValue, _MaximumValue, _MaximumDecimales)
                Dim changed As Boolean = (v <> _Value)
                _Value = v
                ' The text is redrawn even when the value is unchanged, so it always shows the
                ' normalised value; ValueChanged fires only on a real change.
                ShowValue()
                If changed Then RaiseEvent ValueChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property MinimumValue As Decimal
            Get
                Return _MinimumValue
            End Get
            Set(value As Decimal)
                ' The current value is not re-bounded here; new bounds apply from the next Value
                ' set or Validate.
                _MinimumValue = value
            End Set
        End Property

        Public Property MaximumValue As Decimal
            Get
                Return _MaximumValue
            End Get
            Set(value As Decimal)
                _MaximumValue = value
            End Set
        End Property

        Public Property MaximumDecimales As Integer
            Get
                Return _MaximumDecimales
            End Get
            Set(value As Integer)
                ' Counts below 0 become 0; the text is reformatted, but the stored value is not
                ' re-rounded until it is set again.
                _MaximumDecimales = Math.Max(0, value)
                ShowValue()
            End Set
        End Property

        ''' <summary>False shows an empty box for 0.</summary>
        Public Property ShowZero As Boolean
            Get
                Return _ShowZero
            End Get
            Set(value As Boolean)
                _ShowZero = value
                ShowValue()
            End Set
        End Property

        Public Property MaxLength As Integer
            Get
                Return _TextBox.MaxLength
            End Get
            Set(value As Integer)
                ' MaxLength limits typing only; text written by ShowValue is not cut to it.
                _TextBox.MaxLength = value
            End Set
        End Property

        Public Property [ReadOnly] As Boolean
            Get
                Return _TextBox.ReadOnly
            End Get
            Set(value As Boolean)
                _TextBox.ReadOnly = value
            End Set
        End Property

        Public Property TextEnabled As Boolean
            Get
                Return _TextBox.Enabled
            End Get
            Set(value As Boolean)
                _TextBox.Enabled = value
            End Set
        End Property

        Public Property ContentBackColor As Color
            Get
                Return _ContentBackColor
            End Get
            Set(value As Color)
                _ContentBackColor = value
                ' A TextBox rejects a transparent background, so empty or partly transparent
                ' colours show as the window colour; the requested colour is still stored for
                ' Validate to restore.
                _TextBox.BackColor = If(value.IsEmpty OrElse value.A < 255, SystemColors.Window, value)
            End Set
        End Property

        Public Property TextColor As Color
            Get
                Return _TextColor
            End Get
            Set(value As Color)
                _TextColor = value
                _TextBox.ForeColor = If(value.IsEmpty, SystemColors.WindowText, value)
            End Set
        End Property

        Public Property ErrorContentBackColor As Color = Color.MistyRose
        Public Property ErrorTextColor As Color = Color.Red

        ''' <summary>Reads the entry into <see cref="Value"/>; returns False (and shows the error colours) when it is no number.</summary>
        Public Shadows Function Validate() As Boolean
            Dim v As Decimal
            If Not DecimalTextBox.TryReadEntry(_TextBox.Text, v) Then
                If Not ErrorContentBackColor.IsEmpty Then _TextBox.BackColor = ErrorContentBackColor
                If Not ErrorTextColor.IsEmpty Then _TextBox.ForeColor = ErrorTextColor
                ' On failure, Value and the typed text stay as they were.
                Return False
            End If
            ' Re-running the colour setters clears the error colours left by an earlier failed
            ' entry.
            ContentBackColor = _ContentBackColor
            TextColor = _TextColor
            ' Storing the value rewrites the text in display form, so 3.1 shows with two decimals
            ' by default.
            Value = v
            Return True
        End Function

        Private Sub ShowValue()
            _TextBox.Text = DecimalTextBox.DisplayText(_Value, _MaximumDecimales, _ShowZero)
        End Sub

    End Class

End Namespace
