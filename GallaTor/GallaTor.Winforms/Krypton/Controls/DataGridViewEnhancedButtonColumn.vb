Namespace GallaTor.Winforms.Krypton.Controls

    ''' <summary>
    ''' A grid column of buttons showing the column's <see cref="DataGridViewButtonColumn.Text"/>;
    ''' each cell can hide its button (<see cref="DataGridViewEnhancedButtonCell.ButtonVisible"/>).
    ''' </summary>
    Public Class DataGridViewEnhancedButtonColumn
        Inherits DataGridViewButtonColumn

        Public Sub New()
            MyBase.New()
            CellTemplate = New DataGridViewEnhancedButtonCell()
            UseColumnTextForButtonValue = True
        End Sub

        ''' <summary>Krypton look of the buttons (kept as set).</summary>
        Public Property ButtonStyle As ComponentFactory.Krypton.Toolkit.ButtonStyle = ComponentFactory.Krypton.Toolkit.ButtonStyle.Standalone

        Public Overrides Function Clone() As Object
            Dim col As DataGridViewEnhancedButtonColumn = DirectCast(MyBase.Clone(), DataGridViewEnhancedButtonColumn)
            col.ButtonStyle = ButtonStyle
            Return col
        End Function

    End Class

End Namespace
