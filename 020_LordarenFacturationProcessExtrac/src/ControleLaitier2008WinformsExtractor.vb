' Adds WinForms grid formatting to the dairy-control extractor: for three known columns it reads
' the row's bound ControleLaitier2008 and tints the cell when a required value is zero, unset or
' undefined.
Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Objets.Clients
Imports Lordaren.Facturation.Objets.Extractions
Imports Lordaren.Facturation.Objets.Extractions.DalteRio
Imports GallaTor.Winforms.Krypton.Controls

Public NotInheritable Class ControleLaitier2008WinformsExtractor
	Inherits ControleLaitier2008Extractor
	Implements IWinformsCommandeExtractor

	Public Sub CellFormatting(ByVal datagrid As DataGridView, ByVal columnName As String, ByVal value As Object, ByVal e As DataGridViewCellFormattingEventArgs) Implements IWinformsCommandeExtractor.CellFormatting
		' Other columns return before the cast below, so their values need not be
		' ControleLaitier2008.
		If columnName <> "col_NombreVachesPresentes" And columnName <> "col_LibelleDateControle" And columnName <> "col_TypeContrat" Then Return

		If value Is Nothing Then Return
		If e Is Nothing Then Throw New ArgumentNullException("e")

		' DirectCast throws InvalidCastException if one of the three columns carries any other
		' type.
		Dim controle As ControleLaitier2008 = DirectCast(value, ControleLaitier2008)
		If columnName = "col_NombreVachesPresentes" AndAlso controle.NombreVachesPresentes = 0 Then e.CellStyle.BackColor = Color.LightSalmon
		If columnName = "col_LibelleDateControle" AndAlso controle.DateControle = Date.MinValue Then e.CellStyle.BackColor = Color.LightSalmon
		' An undefined contract type gets the stronger red, unlike the salmon used above.
		If columnName = "col_TypeContrat" AndAlso controle.TypeContrat = TypageProtocolePeseeCL.NonDefini Then e.CellStyle.BackColor = Color.Red
	End Sub

End Class
