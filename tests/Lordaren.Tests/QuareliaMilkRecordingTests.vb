Imports System.Reflection
Imports System.Runtime.Serialization
Imports Lordaren.Facturation.Objets.Extractions.Quarelia

''' <summary>
''' A Quarelia milk-recording row of part 014: what it works out from the billed values. The rows
''' come from the server; here they are rows with nothing recorded but the period end.
''' </summary>
Public Class QuareliaMilkRecordingTests

    Private Shared Function Row(finPeriode As Date) As ControleLaitierQuarelia
        Dim result As ControleLaitierQuarelia = CType(FormatterServices.GetUninitializedObject(GetType(ControleLaitierQuarelia)), ControleLaitierQuarelia)
        GetType(ControleLaitierQuarelia).GetField("_DtFinPeriode", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(result, finPeriode)
        Return result
    End Function

    <Fact>
    Public Sub AdviceReductionOnlyForSmallHerdsIn2011Too()
        Dim ctl As ControleLaitierQuarelia = Row(New Date(2011, 12, 31))
        ctl.LibelleNombreVachesFacturees = "25"
        Assert.True(ctl.AvecReductionConseil)
        ' 40 billed cows or more, or none: no reduction, as in 2012.
        ctl.LibelleNombreVachesFacturees = "40"
        Assert.False(ctl.AvecReductionConseil)
        ctl.LibelleNombreVachesFacturees = "0"
        Assert.False(ctl.AvecReductionConseil)
    End Sub

End Class
