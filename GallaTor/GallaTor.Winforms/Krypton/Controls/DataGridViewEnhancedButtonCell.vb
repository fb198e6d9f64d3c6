Namespace GallaTor.Winforms.Krypton.Controls

    ''' <summary>Cell of a <see cref="DataGridViewEnhancedButtonColumn"/>: a button that can be hidden.</summary>
    Public Class DataGridViewEnhancedButtonCell
        Inherits DataGridViewButtonCell

        ''' <summary>False paints the cell's background only, without the button.</summary>
        Public Property ButtonVisible As Boolean = True

        ''' <summary>
        ''' The grid makes new cells by cloning the column's CellTemplate, and the base clone copies
        ''' only the framework's own properties. ButtonVisible is copied here, or every new cell
        ''' would come back with the default True.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim cell As DataGridViewEnhancedButtonCell = DirectCast(MyBase.Clone(), DataGridViewEnhancedButtonCell)
            cell.ButtonVisible = ButtonVisible
            Return cell
        End Function

        Protected Overrides Sub Paint(ByVal graphics As Graphics, ByVal clipBounds As Rectangle, ByVal cellBounds As Rectangle, ByVal rowIndex As Integer,
                                      ByVal elementState As DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object,
                                      ByVal errorText As String, ByVal cellStyle As DataGridViewCellStyle,
                                      ByVal advancedBorderStyle As DataGridViewAdvancedBorderStyle, ByVal paintParts As DataGridViewPaintParts)
            If ButtonVisible Then
                MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, elementState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts)
            Else
                ' Masking the requested parts with Background and Border keeps only those two, so
                ' the button, focus, selection and error icon are dropped while the cell still
                ' matches its row. The And keeps a part off when the grid did not ask for it.
                MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, elementState, value, formattedValue, errorText, cellStyle, advancedBorderStyle,
                             paintParts And (DataGridViewPaintParts.Background Or DataGridViewPaintParts.Border))
            End If
        End Sub

    End Class

End Namespace
