' Extends ICommandeExtractor with a cell-formatting hook that gets the grid, the column name, the
' value and the standard formatting arguments, through which e.Value can be replaced.
Imports Lordaren.Facturation.Winforms.Krypton
Imports GallaTor.Winforms.Krypton.Controls

Namespace Global.Lordaren.Facturation.Process.Extractions
Public Interface IWinformsCommandeExtractor
    Inherits ICommandeExtractor

    Sub CellFormatting(datagrid As DataGridView, columnName As String, value As Object, e As DataGridViewCellFormattingEventArgs)
End Interface
End Namespace
