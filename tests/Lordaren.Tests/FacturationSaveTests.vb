Imports System.Reflection
Imports Lordaren.Facturation.Winforms.Krypton.Forms.Maintenance
Imports Lordaren.InterServices.Data

''' <summary>
''' Saves of the invoicing objects of 006 through their Action_ procedure: the command and the values the
''' data layer is given, up to the server it cannot reach here.
''' </summary>
<Collection("MajIC")>
Public Class FacturationSaveTests

    ''' <summary>
    ''' The maintenance screen's correction of invoice 95366 (DiversTraitements.Traitement14_Divers) fills a
    ''' diminution and saves it before anything else.
    ''' </summary>
    <Fact>
    Public Sub DiversTraitementsSavesTheCorrectionDiminutionThroughActionFacDiminution()
        Dim traitement As MethodInfo = GetType(DiversTraitements).GetMethod("Traitement14_Divers", BindingFlags.NonPublic Or BindingFlags.Static)

        Dim sent As String() = SavedCommands.CommandsSent(Sub() traitement.Invoke(Nothing, {InterServicesDataWorker.NewInstance()})) _
            .Replace(vbCr, "").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries) _
            .Where(Function(line) Not line.Contains(" === ")) _
            .Select(Function(line) If(line.StartsWith(" "), line.Trim(), line.Substring("2024-01-01 00:00:00.000 ".Length))).ToArray()

        Assert.Equal({"[INTER_SERVICES] StoredProcedure : dbo.Action_FAC_DIMINUTION", "@MODE = I", "@IdDiminution = NULL", "@CdFacture = 95366",
                      "@MontantHT = 255", "@MontantTVA = 49.98", "@MontantTTC = 304.98", "@NbUbe = 0", "@EspeceCVO = NULL",
                      "@Commentaire = Annulation demandée par certificat administratif"},
                     sent)
    End Sub

End Class
