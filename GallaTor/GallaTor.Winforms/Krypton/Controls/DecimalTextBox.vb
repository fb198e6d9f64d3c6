Imports System.Globalization

Namespace GallaTor.Winforms.Krypton.Controls

    ''' <summary>
    ''' A text box for a decimal number (no caption). The entry is read when the box is validated:
    ''' kept between <see cref="MinimumValue"/> and <see cref="MaximumValue"/>, rounded to
    ''' <see cref="MaximumDecimales"/> decimals; an entry that is no number shows in the error colours.
    ''' </summary>
    Public Class DecimalTextBox
        Inherits ComponentFactory.Krypton.Toolkit.KryptonTextBox

        Private _Value As Decimal
        Private _MaximumDecimales As Integer = 2
        Private _ShowZero As Boolean = True
        Private _ContentBackColor As Color = SystemColors.Window
        Private _TextColor As Color = SystemColors.WindowText

        Public Event ValueChanged As EventHandler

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
                Dim v As Decimal = Math.Round(Math.Max(MinimumValue, Math.Min(MaximumValue, value)), _MaximumDecimales)
                Dim changed As Boolean = (v <> _Value)
                _Value = v
                ShowValue()
                If changed Then RaiseEvent ValueChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property MinimumValue As Decimal = Decimal.MinValue
        Public Property MaximumValue As Decimal = Decimal.MaxValue

        Public Property MaximumDecimales As Integer
            Get
                Return _MaximumDecimales
            End Get
            Set(value As Integer)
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
            Dim txt As String = Text.Trim()
            Dim v As Decimal
            If txt.Length > 0 AndAlso Not Decimal.TryParse(txt.Replace("."c, ","c), NumberStyles.Number, CultureInfo.GetCultureInfo("fr-FR"), v) Then
                If Not ErrorContentBackColor.IsEmpty Then BackColor = ErrorContentBackColor
                If Not ErrorTextColor.IsEmpty Then ForeColor = ErrorTextColor
            Else
                ContentBackColor = _ContentBackColor
                TextColor = _TextColor
                Value = v
            End If
            MyBase.OnValidating(e)
        End Sub

        Private Sub ShowValue()
            If _Value = 0D AndAlso Not _ShowZero Then
                Text = String.Empty
            Else
                Text = _Value.ToString("N" & _MaximumDecimales.ToString(CultureInfo.InvariantCulture), CultureInfo.CurrentCulture)
            End If
        End Sub

    End Class

End Namespace
