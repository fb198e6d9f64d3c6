Imports System.Reflection
Imports Lordaren.Facturation.Process.Export

''' <summary>
''' Lines the accounting exports of 006 (Muse, Bellemex) write for an invoice.
''' </summary>
Public Class FacturationExportTests

    ''' <summary>
    ''' An article observation is cut into the three 50-character comment fields of the export line
    ''' (BaseExportFacture.SplitComment, as ExportMuse and ExportBellemex call it). Three words of 50
    ''' characters each fill the three fields, none left empty and none dropped.
    ''' </summary>
    <Fact>
    Public Sub ObservationOfThreeFullWordsFillsTheThreeCommentFields()
        Dim splitComment As MethodInfo = GetType(BaseExportFacture).GetMethod("SplitComment", BindingFlags.NonPublic Or BindingFlags.Static)
        Dim mot1 As String = "Vaccination".PadRight(50, "1"c)
        Dim mot2 As String = "Prophylaxie".PadRight(50, "2"c)
        Dim mot3 As String = "Deplacement".PadRight(50, "3"c)

        Dim lignes = DirectCast(splitComment.Invoke(Nothing, {mot1 & " " & mot2 & " " & mot3, 50, 3, " "c}), Queue(Of String))

        Assert.Equal({mot1, mot2, mot3}, lignes.ToArray())
    End Sub

    ''' <summary>
    ''' A line break typed in an observation separates words like a space, so no comment field of
    ''' the one-line export record holds a line break.
    ''' </summary>
    <Fact>
    Public Sub ObservationLineBreaksSeparateWordsLikeSpaces()
        Dim splitComment As MethodInfo = GetType(BaseExportFacture).GetMethod("SplitComment", BindingFlags.NonPublic Or BindingFlags.Static)

        Dim lignes = DirectCast(splitComment.Invoke(Nothing, {"Vaccination" & vbCrLf & "Prophylaxie" & vbLf & "Deplacement", 50, 3, " "c}), Queue(Of String))

        Assert.Equal({"Vaccination Prophylaxie Deplacement"}, lignes.ToArray())
    End Sub

End Class
