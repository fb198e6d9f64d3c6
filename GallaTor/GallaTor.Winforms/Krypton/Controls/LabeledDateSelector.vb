Namespace GallaTor.Winforms.Krypton.Controls

    ''' <summary>
    ''' A date picker with its caption on the left. Date.MinValue is "no date": the picker then
    ''' shows <see cref="CustomNullText"/> and <see cref="Checked"/> is False. A date outside
    ''' <see cref="MinDate"/>..<see cref="MaxDate"/> is brought inside them.
    ''' </summary>
    Public Class LabeledDateSelector
        Inherits KryptonUserControl

        Private ReadOnly _Label As Label
        Private ReadOnly _Picker As DateTimePicker
        ''' <summary>
        ''' Date.MinValue marks no date; the selector starts on today's date.
        ''' </summary>
        Private _Value As Date = Date.Today
        ''' <summary>
        ''' The range starts as the picker's own full range; MinDate and MaxDate can only narrow it.
        ''' </summary>
        Private _MinDate As Date = DateTimePicker.MinimumDateTime
        Private _MaxDate As Date = DateTimePicker.MaximumDateTime
        Private _Format As DateTimePickerFormat = DateTimePickerFormat.Short
        Private _CustomFormat As String = String.Empty
        Private _CustomNullText As String = String.Empty
        Private _DateEnabled As Boolean = True
        Private _ReadOnly As Boolean
        ''' <summary>
        ''' Set while ShowValue writes to the picker, so the picker's ValueChanged is not taken for
        ''' a user change and fed back into Value.
        ''' </summary>
        Private _ShowingValue As Boolean

        ''' <summary>Raised when <see cref="Value"/> changes, typed, picked or set.</summary>
        Public Event ValueChanged As EventHandler

        Public Sub New()
            _Picker = New DateTimePicker With {.Dock = DockStyle.Fill, .Format = DateTimePickerFormat.Short}
            _Label = New Label With {.Dock = DockStyle.Left, .AutoSize = True, .TextAlign = ContentAlignment.MiddleLeft}
            ' The picker is added before the label so the label docks on the left first and the
            ' picker fills what remains.
            Controls.Add(_Picker)
            Controls.Add(_Label)
            AddHandler _Picker.ValueChanged, AddressOf Picker_ValueChanged
            AddHandler _Picker.KeyDown, AddressOf Picker_KeyDown
            Size = New Size(200, 20)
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

        Public Property ShowLabel As Boolean
            Get
                Return _Label.Visible
            End Get
            Set(value As Boolean)
                _Label.Visible = value
            End Set
        End Property

        ''' <summary>The date shown, Date.MinValue when there is none.</summary>
        <Bindable(True)>
        Public Property Value As Date
            Get
                Return _Value
            End Get
            Set(value As Date)
                ' Date.MinValue skips clamping because it marks no date and lies below any
                ' MinDate; any other date is clamped, so a value a month before MinDate becomes
                ' MinDate itself.
                If value <> Date.MinValue Then value = If(value < _MinDate, _MinDate, If(value > _MaxDate, _MaxDate, value))
                ' An equal value returns early, with no redraw and no ValueChanged; a time part
                ' set in code is kept and compared too.
                If value = _Value Then Return
                _Value = value
                ShowValue()
                RaiseEvent ValueChanged(Me, EventArgs.Empty)
            End Set
        End Property

        ''' <summary><see cref="Value"/> as a nullable date: Nothing when there is none.</summary>
        <Bindable(True)>
        Public Property ValueNullable As Date?
            Get
                If _Value = Date.MinValue Then Return Nothing
                Return _Value
            End Get
            Set(value As Date?)
                ' Nothing maps to Date.MinValue, the no-date marker.
                Me.Value = If(value.HasValue, value.Value, Date.MinValue)
            End Set
        End Property

        ''' <summary>True when a date is set; False clears it, True sets today's date on an empty selector.</summary>
        Public Property Checked As Boolean
            Get
                Return _Value <> Date.MinValue
            End Get
            Set(value As Boolean)
                ' Setting the current state again does nothing, so True keeps an existing date;
                ' True on an empty selector gives today, clamped into MinDate..MaxDate by Value.
                If value = Checked Then Return
                Me.Value = If(value, Date.Today, Date.MinValue)
            End Set
        End Property

        Public Property MinDate As Date
            Get
                Return _MinDate
            End Get
            Set(value As Date)
                ' The new minimum is raised to the picker's lower limit, and MaxDate is pulled up
                ' to it so the range never inverts.
                _MinDate = If(value < DateTimePicker.MinimumDateTime, DateTimePicker.MinimumDateTime, value)
                If _MaxDate < _MinDate Then _MaxDate = _MinDate
                ' Reassigning Value re-clamps the current date into the new range, raising
                ' ValueChanged if it moved; ShowValue then pushes the new limits to the picker
                ' even when Value returned early.
                Me.Value = _Value
                ShowValue()
            End Set
        End Property

        Public Property MaxDate As Date
            Get
                Return _MaxDate
            End Get
            Set(value As Date)
                _MaxDate = If(value > DateTimePicker.MaximumDateTime, DateTimePicker.MaximumDateTime, value)
                ' Mirrors MinDate: MinDate is pulled down so the range stays ordered.
                If _MinDate > _MaxDate Then _MinDate = _MaxDate
                Me.Value = _Value
                ShowValue()
            End Set
        End Property

        Public Property Format As DateTimePickerFormat
            Get
                Return _Format
            End Get
            Set(value As DateTimePickerFormat)
                _Format = value
                ShowValue()
            End Set
        End Property

        ''' <summary>Format of the date when <see cref="Format"/> is Custom ("dd/MM/yyyy").</summary>
        Public Property CustomFormat As String
            Get
                Return _CustomFormat
            End Get
            Set(value As String)
                _CustomFormat = If(value, String.Empty)
                ShowValue()
            End Set
        End Property

        ''' <summary>Text shown when there is no date (nothing by default).</summary>
        Public Property CustomNullText As String
            Get
                Return _CustomNullText
            End Get
            Set(value As String)
                _CustomNullText = If(value, String.Empty)
                ShowValue()
            End Set
        End Property

        ''' <summary>False greys the picker out; the caption stays readable.</summary>
        Public Property DateEnabled As Boolean
            Get
                Return _DateEnabled
            End Get
            Set(value As Boolean)
                _DateEnabled = value
                ' The picker is enabled only when DateEnabled is True and ReadOnly is False, so
                ' both setters recompute from both flags.
                _Picker.Enabled = _DateEnabled AndAlso Not _ReadOnly
            End Set
        End Property

        ''' <summary>True shows the date without letting the user change it.</summary>
        Public Property [ReadOnly] As Boolean
            Get
                Return _ReadOnly
            End Get
            Set(value As Boolean)
                _ReadOnly = value
                _Picker.Enabled = _DateEnabled AndAlso Not _ReadOnly
            End Set
        End Property

        ''' <summary>True (by default): the Delete key clears the date.</summary>
        Public Property ClearOnDeletePressed As Boolean = True

        Public Shadows Function Focus() As Boolean
            ' Shadows the user control's Focus so focus goes to the inner picker.
            Return _Picker.Focus()
        End Function

        Private Sub ShowValue()
            _ShowingValue = True
            Try
                ' The limits are widened first because the picker rejects a Value outside its
                ' current MinDate..MaxDate; the real range is restored once the value is in place.
                _Picker.MinDate = DateTimePicker.MinimumDateTime
                _Picker.MaxDate = DateTimePicker.MaximumDateTime
                If _Value = Date.MinValue Then
                    _Picker.Format = DateTimePickerFormat.Custom
                    ' With no date, a custom format made only of quoted literal text shows
                    ' CustomNullText, with its own quotes doubled to stay literal; an empty text
                    ' shows one space so the box looks blank. The picker's hidden date is left as
                    ' it was.
                    _Picker.CustomFormat = If(_CustomNullText.Length = 0, " ", "'" & _CustomNullText.Replace("'", "''") & "'")
                Else
                    _Picker.Value = _Value
                    _Picker.Format = _Format
                    _Picker.CustomFormat = _CustomFormat
                End If
                _Picker.MinDate = _MinDate
                _Picker.MaxDate = _MaxDate
            Finally
                _ShowingValue = False
            End Try
        End Sub

        Private Sub Picker_ValueChanged(ByVal sender As Object, ByVal e As EventArgs)
            ' Changes made by ShowValue are ignored, and so are picker changes while read-only,
            ' when the picker is disabled anyway.
            If _ShowingValue OrElse _ReadOnly Then Return
            ' .Date drops the time part, so a picked date compares equal to one set at midnight.
            Me.Value = _Picker.Value.Date
        End Sub

        Private Sub Picker_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
            If e.KeyCode = Keys.Delete AndAlso ClearOnDeletePressed AndAlso Not _ReadOnly Then
                Me.Value = Date.MinValue
                ' Handled stops the picker from processing the Delete key itself.
                e.Handled = True
            End If
        End Sub

    End Class

End Namespace
