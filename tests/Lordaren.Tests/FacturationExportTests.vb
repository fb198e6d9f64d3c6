Imports System.IO
Imports System.Reflection
Imports GallaTor.Objets.References
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Process.Export
Imports Excel = NetOffice.ExcelApi

''' <summary>
''' Lines the accounting exports of 006 (Muse, Bellemex) and the Excel accounting list write for an invoice.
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

    ''' <summary>
    ''' The Excel accounting list of a campaign gives under "Date" the date its last payment was
    ''' validated, beside the "Payé par" of that payment.
    ''' </summary>
    <Fact>
    Public Sub AccountingListGivesTheValidationDateOfTheLastPayment()
        Dim paiements As PaiementCollection = PaiementCollection.NewInstance()
        paiements.Add(New Paiement With {.DateValidation = #3/14/2024#})
        ' An invoice built without a server (its status labels come from a server list).
        Dim facture As Facture = DirectCast(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(Facture)), Facture)
        For Each champ In {New KeyValuePair(Of String, Object)("_MyAdresse", New GallaTor.Objets.Core.Adresse()),
                           New KeyValuePair(Of String, Object)("__stats", Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(Facture).GetNestedType("StatsFacture", BindingFlags.NonPublic))),
                           New KeyValuePair(Of String, Object)("_NumeroTiers", New Lordaren.InterServices.Objets.IdentifiantTiers("FR01234567", Lordaren.InterServices.Objets.TypeTiersEnum.Cheptel)),
                           New KeyValuePair(Of String, Object)("_Paiements", paiements),
                           New KeyValuePair(Of String, Object)("_Loaded_Paiements", True)}
            GetType(Facture).GetField(champ.Key, BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(facture, champ.Value)
        Next
        Dim factures As FactureCollection = FactureCollection.NewInstance()
        factures.Add(facture)
        Dim fichier As String = Path.Combine(Path.GetTempPath(), "cotisations-dates.xls")

        Dim liste As New CotisationListeComptaVersXls(fichier, New TypeCotisation() With {.Campagne = New Annee(2024)}, factures)
        liste.CreateFile()

        Dim classeur As Excel.Workbook = Excel.Application.Instances.SelectMany(Function(a) a.Workbooks).
            Single(Function(w) w.SavedAs.Contains(fichier))
        Dim feuille As Excel.Worksheet = DirectCast(classeur.Worksheets(1), Excel.Worksheet)
        Assert.Equal("Date", feuille.ValueAt(1, 13))
        Assert.Equal(#3/14/2024#, feuille.ValueAt(2, 13))
    End Sub

End Class
