' Adds the WinForms grid hook to the ECB contribution extractor; its CellFormatting is empty, so
' cells keep their default style.
Imports GallaTor.Winforms.Krypton.Controls

Public NotInheritable Class CotisationEcbWinformsExtractor
	Inherits CotisationEcbExtractor
	Implements IWinformsCommandeExtractor

	Public Sub CellFormatting(ByVal datagrid As DataGridView, ByVal columnName As String, ByVal value As Object, ByVal e As DataGridViewCellFormattingEventArgs) Implements IWinformsCommandeExtractor.CellFormatting
	End Sub

End Class
