' Adapts the FenbeLor milk-recording extractor to the WinForms grid: each formatting event passes
' the row, with this row type's billed-protocol column name and protocol values, to the shared
' ControleLaitierCellFormatting.Format.
Imports Lordaren.Facturation.Objets.Extractions.FenbeLor

Namespace FenbeLor

    ''' <summary>
    ''' The FenbeLor milk-recording extraction with the grid colours of <see cref="ControleLaitierCellFormatting"/>.
    ''' </summary>
    Public Class ControleLaitierFenbeLorWinformsExtractor
        Inherits ControleLaitierFenbeLorExtractor
        Implements IWinformsCommandeExtractor

        Public Sub CellFormatting(datagrid As GallaTor.Winforms.Krypton.Controls.DataGridView, columnName As String, value As Object, e As DataGridViewCellFormattingEventArgs) Implements IWinformsCommandeExtractor.CellFormatting
            ' A cell with no bound row keeps the grid's default style.
            If value Is Nothing Then Return
            If e Is Nothing Then Throw New ArgumentNullException("e")

            Dim leControle As ControleLaitierFenbeLor = DirectCast(value, ControleLaitierFenbeLor)
            ' Format colours the billed protocol only in the column named here,
            ' col_TypeProtocoleFacture.
            ControleLaitierCellFormatting.Format(columnName, leControle, "col_TypeProtocoleFacture", leControle.TypeProtocoleFacture, leControle.TypeProtocoleCalcule, e)
        End Sub

    End Class

End Namespace
