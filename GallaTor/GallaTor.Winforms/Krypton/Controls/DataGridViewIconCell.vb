Namespace GallaTor.Winforms.Krypton.Controls

    ''' <summary>Cell of a <see cref="DataGridViewIconColumn"/>: shows the image of its icon code.</summary>
    Public Class DataGridViewIconCell
        Inherits DataGridViewImageCell

        Public Sub New()
            MyBase.New()
            ' Cells hold the Integer icon code, not the image; GetFormattedValue turns the code
            ' into the picture when the cell is shown.
            ValueType = GetType(Integer)
        End Sub

        Protected Overrides Function GetFormattedValue(ByVal value As Object, ByVal rowIndex As Integer, ByRef cellStyle As DataGridViewCellStyle,
                                                       ByVal valueTypeConverter As TypeConverter, ByVal formattedValueTypeConverter As TypeConverter,
                                                       ByVal context As DataGridViewDataErrorContexts) As Object
            Dim col As DataGridViewIconColumn = TryCast(OwningColumn, DataGridViewIconColumn)
            ' A cell outside an icon column, or whose value is empty or DBNull, formats to
            ' Nothing; a code the set has no image for also gives Nothing through GetImage.
            If col Is Nothing OrElse value Is Nothing OrElse IsDBNull(value) Then Return Nothing
            Return col.IconSet.GetImage(Convert.ToInt32(value, Globalization.CultureInfo.InvariantCulture))
        End Function

        Public Overrides ReadOnly Property DefaultNewRowValue As Object
            Get
                ' New rows start with no value instead of the image cell's default new-row image.
                Return Nothing
            End Get
        End Property

    End Class

End Namespace
