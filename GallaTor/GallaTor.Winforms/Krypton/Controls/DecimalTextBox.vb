Imports System.Globalization

Namespace GallaTor.Winforms.Krypton.Controls

    ''' <summary>
    ''' A text box for a decimal number (no caption). The entry is read when the box is validated:
    ''' kept between <see cref="MinimumValue"/> and <see cref="MaximumValue"/>, rounded to
    ''' <see cref="MaximumDecimales"/> decimals; an entry that is no number shows in the error colours.
    ''' </summary>
    Public Class DecimalTextBox
        Inherits ComponentFactory.Krypton.Toolkit.KryptonTextBox

        ''' <summary>
        ''' _Value always holds the bounded, rounded number; the box text is only its display, read
        ''' back in OnValidating.
        ''' </summary>
        Private _Value As Decimal
        Private _MaximumDecimales As Integer = 2
        Private _ShowZero As Boolean = True
        Private _ContentBackColor As Color = SystemColors.Window
        Private _TextColor As Color = SystemColors.WindowText

        Public Event ValueChanged As EventHandler

        ''' <summary>
        ''' ShowValue runs after the field initializers, so the starting value 0 shows with two
        ''' decimals in the current culture.
        ''' </summary>
        Public Sub New()
            TextAlign = HorizontalAlignment.Right
            ShowValue()
        End Sub

        <Bindable(True)>
        Public Property Value As Decimal
            Get
                Return _Value
            End Get
            Set(value As Decimal)
                ' Clamping comes before rounding: with MinimumValue 0, MaximumValue 100 and 2
                ' decimals, 150.456 becomes 100 and 12.345 becomes 12.34, since Math.Round on a
                ' Decimal rounds half to even.
                Dim v As Decimal = BoundValue(value, MinimumValue, MaximumValue, _MaximumDecimales)
                Dim changed As Boolean = (v <> _Value)
                _Value = v
                ' The text is redrawn even when the value did not change, so an entry like 12.5 is
                ' reformatted with every decimal; ValueChanged fires only on a real change.
                ShowValue()
                If changed Then RaiseEvent ValueChanged(Me, EventArgs.Empty)
            End Set
        End Property

        ''' <summary>
        ''' Changing the bounds does not re-bound the current value; they take effect at the next
        ''' Value assignment or validation.
        ''' </summary>
        Public Property MinimumValue As Decimal = Decimal.MinValue
        Public Property MaximumValue As Decimal = Decimal.MaxValue

        Public Property MaximumDecimales As Integer
            Get
                Return _MaximumDecimales
            End Get
            Set(value As Integer)
                ' Negative counts become 0 and the text is reformatted, but the stored value keeps
                ' its decimals until it is next set.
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

        Public Property TextEnabled As Boolean
            Get
                Return Enabled
            End Get
            Set(value As Boolean)
                Enabled = value
            End Set
        End Property

        Public Property ContentBackColor As Color
            Get
                Return _ContentBackColor
            End Get
            Set(value As Color)
                _ContentBackColor = value
                ' An empty or partly transparent colour shows as the window colour, while the
                ' requested colour is kept so OnValidating can restore it.
                BackColor = If(value.IsEmpty OrElse value.A < 255, SystemColors.Window, value)
            End Set
        End Property

        Public Property TextColor As Color
            Get
                Return _TextColor
            End Get
            Set(value As Color)
                _TextColor = value
                ForeColor = If(value.IsEmpty, SystemColors.WindowText, value)
            End Set
        End Property

        Public Property ErrorContentBackColor As Color = Color.MistyRose
        Public Property ErrorTextColor As Color = Color.Red

        Protected Overrides Sub OnValidating(ByVal e As CancelEventArgs)
            Dim v As Decimal
            ' A failed read leaves Value and the typed text as they were and does not cancel the
            ' event; only the colours flag the entry.
            If Not TryReadEntry(Text, v) Then
                If Not ErrorContentBackColor.IsEmpty Then BackColor = ErrorContentBackColor
                If Not ErrorTextColor.IsEmpty Then ForeColor = ErrorTextColor
            Else
                ' Re-running both setters clears the error colours left by an earlier failed
                ' entry.
                ContentBackColor = _ContentBackColor
                TextColor = _TextColor
                Value = v
            End If
            ' The base call comes last, so Validating handlers already see the new Value.
            MyBase.OnValidating(e)
        End Sub

        Private Sub ShowValue()
            Text = DisplayText(_Value, _MaximumDecimales, _ShowZero)
        End Sub

        ''' <summary>The value brought between <paramref name="minimum"/> and <paramref name="maximum"/>, rounded to <paramref name="decimales"/> decimals.</summary>
        Friend Shared Function BoundValue(ByVal value As Decimal, ByVal minimum As Decimal, ByVal maximum As Decimal, ByVal decimales As Integer) As Decimal
            Return Math.Round(Math.Max(minimum, Math.Min(maximum, value)), decimales)
        End Function

        ''' <summary>Reads an entry ("," or "." as separator); an empty entry is 0. False when it is no number.</summary>
        Friend Shared Function TryReadEntry(ByVal entry As String, ByRef value As Decimal) As Boolean
            Dim txt As String = entry.Trim()
            value = 0D
            ' Dots become commas and the text is parsed with the French culture, whose decimal
            ' separator is the comma, so 12.5 and 12,5 both give 12.5; an all-blank entry counts
            ' as 0.
            Return txt.Length = 0 OrElse Decimal.TryParse(txt.Replace("."c, ","c), NumberStyles.Number, CultureInfo.GetCultureInfo("fr-FR"), value)
        End Function

        ''' <summary>The value as shown, with <paramref name="decimales"/> decimals; empty for 0 unless <paramref name="showZero"/>.</summary>
        Friend Shared Function DisplayText(ByVal value As Decimal, ByVal decimales As Integer, ByVal showZero As Boolean) As String
            If value = 0D AndAlso Not showZero Then Return String.Empty
            ' N format with the given decimals in the current culture, so group separators appear,
            ' such as 1,234.50 in English.
            Return value.ToString("N" & decimales.ToString(CultureInfo.InvariantCulture), CultureInfo.CurrentCulture)
        End Function

    End Class

End Namespace
