Namespace GallaTor.Winforms.Krypton.Controls

    ''' <summary>A text box with its caption on the left.</summary>
    Public Class LabeledTextBox
        Inherits KryptonUserControl

        ''' <summary>
        ''' The caption on the left; its text is LabelText and its visibility is ShowLabel, and it
        ''' holds none of the value of Text.
        ''' </summary>
        Private ReadOnly _Label As Label
        Private ReadOnly _TextBox As TextBox
        ''' <summary>
        ''' Keeps the colour exactly as it was set, so the TextBackColor getter returns it even when
        ''' the inner text box shows SystemColors.Window instead.
        ''' </summary>
        Private _TextBackColor As Color = Color.Empty

        Public Sub New()
            _TextBox = New TextBox With {.Dock = DockStyle.Fill, .BorderStyle = BorderStyle.FixedSingle}
            _Label = New Label With {.Dock = DockStyle.Left, .AutoSize = True, .TextAlign = ContentAlignment.MiddleLeft}
            ' The Fill text box is added before the Left-docked label so that the label is laid
            ' out first and the text box takes only the width left over; in the other order the
            ' text box would fill the whole control, with the label over it.
            Controls.Add(_TextBox)
            Controls.Add(_Label)
            ' Re-raises the inner text box's events as this control's own, with this control as
            ' sender, so handlers attached to the user control (such as the FileChanged relay of
            ' LabeledOpenFileTextBox) run when the user types.
            AddHandler _TextBox.TextChanged, Sub(s, e) OnTextChanged(e)
            AddHandler _TextBox.KeyDown, Sub(s, e) OnKeyDown(e)
            AddHandler _TextBox.KeyPress, Sub(s, e) OnKeyPress(e)
            Size = New Size(200, 20)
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

        ''' <summary>
        ''' Text is routed to the inner text box, and these attributes make it visible in the
        ''' designer, serialized and bindable.
        ''' </summary>
        <Bindable(True), Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
        Public Overrides Property Text As String
            Get
                Return _TextBox.Text
            End Get
            Set(value As String)
                _TextBox.Text = value
            End Set
        End Property

        Public Property MaxLength As Integer
            Get
                Return _TextBox.MaxLength
            End Get
            Set(value As Integer)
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

        ''' <summary>False greys the text box out; the caption stays readable.</summary>
        Public Property TextEnabled As Boolean
            Get
                Return _TextBox.Enabled
            End Get
            Set(value As Boolean)
                _TextBox.Enabled = value
            End Set
        End Property

        Public Property Multiline As Boolean
            Get
                Return _TextBox.Multiline
            End Get
            Set(value As Boolean)
                _TextBox.Multiline = value
            End Set
        End Property

        Public Property ScrollBars As ScrollBars
            Get
                Return _TextBox.ScrollBars
            End Get
            Set(value As ScrollBars)
                _TextBox.ScrollBars = value
            End Set
        End Property

        Public Property CharacterCasing As CharacterCasing
            Get
                Return _TextBox.CharacterCasing
            End Get
            Set(value As CharacterCasing)
                _TextBox.CharacterCasing = value
            End Set
        End Property

        Public Property TextAlign As HorizontalAlignment
            Get
                Return _TextBox.TextAlign
            End Get
            Set(value As HorizontalAlignment)
                _TextBox.TextAlign = value
            End Set
        End Property

        ''' <summary>Background of the text box; Color.Empty keeps the system colour.</summary>
        Public Property TextBackColor As Color
            Get
                Return _TextBackColor
            End Get
            Set(value As Color)
                _TextBackColor = value
                ' A text box takes no transparent background, so an empty or partly transparent
                ' colour falls back to the window colour: Color.FromArgb(128, 255, 0, 0) has A =
                ' 128 and shows as SystemColors.Window, while Color.Red (A = 255) is applied as
                ' given.
                _TextBox.BackColor = If(value.IsEmpty OrElse value.A < 255, SystemColors.Window, value)
            End Set
        End Property

        ''' <summary>
        ''' Reports the focus of the inner text box, which is what holds the focus while the user
        ''' types in this control.
        ''' </summary>
        Public Overrides ReadOnly Property Focused As Boolean
            Get
                Return _TextBox.Focused
            End Get
        End Property

        ''' <summary>
        ''' Shadows hides Control.Focus only for calls made through a LabeledTextBox reference; a
        ''' call through a Control reference still focuses the user control itself, not the text
        ''' box.
        ''' </summary>
        Public Shadows Function Focus() As Boolean
            Return _TextBox.Focus()
        End Function

        ''' <summary>
        ''' Selects the whole content of the inner text box, such as a value to be typed over.
        ''' </summary>
        Public Sub SelectAll()
            _TextBox.SelectAll()
        End Sub

    End Class

End Namespace
