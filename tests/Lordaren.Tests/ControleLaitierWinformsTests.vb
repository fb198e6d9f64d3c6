Imports System.Drawing
Imports System.Windows.Forms
Imports Lordaren.Facturation.Objets.Extractions.FenbeLor
Imports Lordaren.Facturation.Objets.Extractions.GaldeNia
Imports Lordaren.Facturation.Process.Extractions.FenbeLor
Imports Lordaren.Facturation.Process.Extractions.GaldeNia

''' <summary>
''' The WinForms milk-recording extractors of FenbeLor and GaldeNia: how they colour the rows of the
''' extraction grid before invoicing. The rows come from the server; here they are rows with nothing
''' recorded (no cows, no protocol).
''' </summary>
Public Class ControleLaitierWinformsTests

    <Fact>
    Public Sub FenbeLorMilkRecordingFlagsMissingBilledValues()
        Using extractor As New ControleLaitierFenbeLorWinformsExtractor()
            ' No billed cows: salmon; the mean (also 0) agrees, so no red text.
            Dim style As DataGridViewCellStyle = ExtractionsWinformsTests.Formatting(Of ControleLaitierFenbeLor)(extractor, "col_LibelleNombreVachesFacturees")
            Assert.Equal(Color.LightSalmon, style.BackColor)
            Assert.True(style.ForeColor.IsEmpty)
            ' No billed protocol: salmon.
            Assert.Equal(Color.LightSalmon, ExtractionsWinformsTests.Formatting(Of ControleLaitierFenbeLor)(extractor, "col_TypeProtocoleFacture").BackColor)
            ' Weighed herd: no red background.
            Assert.True(ExtractionsWinformsTests.Formatting(Of ControleLaitierFenbeLor)(extractor, "col_SansPesee").BackColor.IsEmpty)
        End Using
    End Sub

    <Fact>
    Public Sub GaldeNiaMilkRecordingFlagsItsOwnBilledProtocolColumn()
        Using extractor As New ControleLaitierGaldeNiaWinformsExtractor()
            Assert.Equal(Color.LightSalmon, ExtractionsWinformsTests.Formatting(Of ControleLaitierGaldeNia)(extractor, "col_TypeProtocolePeseeFacture").BackColor)
            ' FenbeLor's name for that column is no column of GaldeNia's grid.
            Assert.True(ExtractionsWinformsTests.Formatting(Of ControleLaitierGaldeNia)(extractor, "col_TypeProtocoleFacture").BackColor.IsEmpty)
        End Using
    End Sub

End Class
