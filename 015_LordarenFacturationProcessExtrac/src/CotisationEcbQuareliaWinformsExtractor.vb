' Adds the Winforms cell-formatting hook to the ECB contribution extractor. Its CellFormatting is
' empty, so cells keep the grid's default style.
Imports GallaTor.Winforms.Krypton.Controls
Imports System.Windows.Forms

Public NotInheritable Class CotisationEcbQuareliaWinformsExtractor
    Inherits CotisationEcbQuareliaExtractor
    Implements IWinformsCommandeExtractor


    Public Sub CellFormatting(datagrid As GallaTor.Winforms.Krypton.Controls.DataGridView, columnName As String, value As Object, e As DataGridViewCellFormattingEventArgs) Implements IWinformsCommandeExtractor.CellFormatting
    End Sub

End Class
