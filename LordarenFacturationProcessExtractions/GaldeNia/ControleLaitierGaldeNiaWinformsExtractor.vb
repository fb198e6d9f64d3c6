' Adapts the GaldeNia milk-recording extractor to the WinForms grid: each formatting event hands
' the row to ControleLaitierCellFormatting.Format, together with the billed and calculated
' protocols, which GaldeNia rows name differently.
Imports Lordaren.Facturation.Objets.Extractions.GaldeNia

Namespace GaldeNia

    ''' <summary>
    ''' The GaldeNia milk-recording extraction with the grid colours of <see cref="ControleLaitierCellFormatting"/>.
    ''' </summary>
    Public Class ControleLaitierGaldeNiaWinformsExtractor
        Inherits ControleLaitierGaldeNiaExtractor
        Implements IWinformsCommandeExtractor

        Public Sub CellFormatting(datagrid As GallaTor.Winforms.Krypton.Controls.DataGridView, columnName As String, value As Object, e As DataGridViewCellFormattingEventArgs) Implements IWinformsCommandeExtractor.CellFormatting
            If value Is Nothing Then Return
            If e Is Nothing Then Throw New ArgumentNullException("e")

            ' A value of another row type makes DirectCast throw InvalidCastException.
            Dim leControle As ControleLaitierGaldeNia = DirectCast(value, ControleLaitierGaldeNia)
            ' Here the billed protocol column is col_TypeProtocolePeseeFacture, so only that
            ' column gets the salmon and red checks.
            ControleLaitierCellFormatting.Format(columnName, leControle, "col_TypeProtocolePeseeFacture", leControle.TypeProtocolePeseeFacture, leControle.TypeProtocolePeseeCalcule, e)
        End Sub

    End Class

End Namespace
