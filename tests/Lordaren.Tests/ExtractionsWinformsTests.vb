Imports System.Drawing
Imports System.Runtime.Serialization
Imports System.Windows.Forms
Imports Lordaren.Facturation.Objets.Extractions.DalteRio
Imports Lordaren.Facturation.Objets.Extractions.Quarelia
Imports Lordaren.Facturation.Process.Extractions.DalteRio
Imports Lordaren.Facturation.Process.Extractions.Quarelia

''' <summary>
''' The WinForms order extractors of parts 015 (Quarelia) and 020 (DalteRio): how they colour the
''' rows of the extraction grid before invoicing. The rows come from the server; here they are
''' rows with nothing recorded (no visit, no cows, no protocol).
''' </summary>
Public Class ExtractionsWinformsTests

    Friend Shared Function Formatting(Of T)(extractor As Lordaren.Facturation.Process.Extractions.IWinformsCommandeExtractor, columnName As String) As DataGridViewCellStyle
        Dim row As Object = FormatterServices.GetUninitializedObject(GetType(T))
        Dim e As New DataGridViewCellFormattingEventArgs(0, 0, Nothing, GetType(String), New DataGridViewCellStyle())
        extractor.CellFormatting(Nothing, columnName, row, e)
        Return e.CellStyle
    End Function

    <Fact>
    Public Sub QuareliaMilkRecordingFlagsMissingBilledValuesAndMismatches()
        Using extractor As New ControleLaitierQuareliaWinformsExtractor()
            ' No billed cows: salmon; the mean (also 0) agrees, so no red text.
            Dim style As DataGridViewCellStyle = Formatting(Of ControleLaitierQuarelia)(extractor, "col_LibelleNombreVachesFacturees")
            Assert.Equal(Color.LightSalmon, style.BackColor)
            Assert.True(style.ForeColor.IsEmpty)
            ' No billed protocol: salmon.
            Assert.Equal(Color.LightSalmon, Formatting(Of ControleLaitierQuarelia)(extractor, "col_TypeContratFacture").BackColor)
            ' No base fee billed where one is due: red text.
            Assert.Equal(Color.Red, Formatting(Of ControleLaitierQuarelia)(extractor, "col_LibelleNombreCotisationBase").ForeColor)
            ' Weighed herd: no red background.
            Assert.True(Formatting(Of ControleLaitierQuarelia)(extractor, "col_SansPesee").BackColor.IsEmpty)
        End Using
    End Sub

    <Fact>
    Public Sub DalteRioMilkRecordingFlagsOnlyItsThreeColumns()
        Using extractor As New ControleLaitier2008WinformsExtractor()
            Assert.Equal(Color.LightSalmon, Formatting(Of ControleLaitier2008)(extractor, "col_NombreVachesPresentes").BackColor)
            Assert.Equal(Color.LightSalmon, Formatting(Of ControleLaitier2008)(extractor, "col_LibelleDateControle").BackColor)
            Assert.Equal(Color.Red, Formatting(Of ControleLaitier2008)(extractor, "col_TypeContrat").BackColor)
            Assert.True(Formatting(Of ControleLaitier2008)(extractor, "col_NomEleveur").BackColor.IsEmpty)
        End Using
    End Sub

End Class
