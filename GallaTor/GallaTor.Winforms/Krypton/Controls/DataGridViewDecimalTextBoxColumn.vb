Imports System.Globalization

Namespace GallaTor.Winforms.Krypton.Controls

    ''' <summary>
    ''' A grid column of decimal numbers: what is typed in a cell is kept between
    ''' <see cref="MinimumValue"/> and <see cref="MaximumValue"/> and rounded to
    ''' <see cref="MaximumDecimales"/> decimals, as in <see cref="DecimalTextBox"/>.
    ''' </summary>
    Public Class DataGridViewDecimalTextBoxColumn
        Inherits DataGridViewTextBoxColumn

        Public Sub New()
            MyBase.New()
            CellTemplate = New DataGridViewDecimalTextBoxCell()
            ValueType = GetType(Decimal)
        End Sub

        Public Property MinimumValue As Decimal = Decimal.MinValue
        Public Property MaximumValue As Decimal = Decimal.MaxValue
        Public Property MaximumDecimales As Integer = 2

        ''' <summary>Most characters a cell accepts (the column's MaxInputLength).</summary>
        Public Property MaxLength As Integer
            Get
                Return MaxInputLength
            End Get
            Set(value As Integer)
                MaxInputLength = value
            End Set
        End Property

        Public Overrides Function Clone() As Object
            Dim col As DataGridViewDecimalTextBoxColumn = DirectCast(MyBase.Clone(), DataGridViewDecimalTextBoxColumn)
            col.MinimumValue = MinimumValue
            col.MaximumValue = MaximumValue
            col.MaximumDecimales = MaximumDecimales
            Return col
        End Function

        ''' <summary>The cell of the column: parses the entry and applies the column's bounds.</summary>
        Private Class DataGridViewDecimalTextBoxCell
            Inherits DataGridViewTextBoxCell

            Public Overrides Function ParseFormattedValue(formattedValue As Object, cellStyle As DataGridViewCellStyle, formattedValueTypeConverter As TypeConverter, valueTypeConverter As TypeConverter) As Object
                Dim col As DataGridViewDecimalTextBoxColumn = TryCast(OwningColumn, DataGridViewDecimalTextBoxColumn)
                Dim txt As String = If(formattedValue, String.Empty).ToString().Trim()
                Dim v As Decimal
                If col Is Nothing OrElse Not Decimal.TryParse(txt.Replace("."c, ","c), NumberStyles.Number, CultureInfo.GetCultureInfo("fr-FR"), v) Then
                    Return MyBase.ParseFormattedValue(formattedValue, cellStyle, formattedValueTypeConverter, valueTypeConverter)
                End If
                Return Math.Round(Math.Max(col.MinimumValue, Math.Min(col.MaximumValue, v)), Math.Max(0, col.MaximumDecimales))
            End Function

        End Class

    End Class

End Namespace
