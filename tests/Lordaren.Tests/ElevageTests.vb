Imports System.IO
Imports GallaTor.Objets.References
Imports Lordaren.Elevage.Objets.ControlePerfLait
Imports Lordaren.Elevage.Objets.OpCom
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Process.Export
Imports Excel = NetOffice.ExcelApi

Public Class ElevageTests

    ' The Op'Com files are stored under <root>\<year>\<week>; each line of a file gives a movement
    ' dated on the day of the month it names, within the file's week.
    <Fact>
    Public Sub OpComFilesGiveMovementsDatedInTheirWeekAndAFileWithAnOutsideDayFails()
        Dim root As String = Path.Combine(Path.GetTempPath(), "opcom-" & Guid.NewGuid().ToString("N"))
        Try
            Directory.CreateDirectory(Path.Combine(root, "An_2015", "Sem07"))
            Directory.CreateDirectory(Path.Combine(root, "An_2015", "Sem08"))
            ' Week 2015-W07 runs from Monday 9 to Sunday 15 February.
            File.WriteAllLines(Path.Combine(root, "An_2015", "Sem07", "entrees.csv"), {
                "FR67123456;10;FR67999999;OP1;FR1234567890;FR67555555",
                "FR67123456;15;FR67999999;OP2;FR1234567891;FR67555555"})
            ' Day 3 is not in 2015-W08 (16 to 22 February).
            File.WriteAllLines(Path.Combine(root, "An_2015", "Sem08", "sorties.csv"), {
                "FR68123456;3;FR68999999;OP3;FR1234567892;FR68555555"})

            Dim files As FichierOpComCollection = FichierOpComCollection.Load(New DirectoryInfo(root), "entrees.csv", "sorties.csv", FindFilesOpComMode.StructureAnneeSemaine)
            Assert.Equal({"2015 - 07", "2015 - 08"}, files.Select(Function(f) f.LibelleSemaine))
            Dim entrees As FichierOpCom = files(0), sorties As FichierOpCom = files(1)
            Assert.Equal(TypeMouvementOpCom.Entree, entrees.TypeMouvement)

            ' A shift of the week by two days (7 to 13 February) leaves day 15 outside it.
            Assert.Throws(Of OpComImportException)(Function() MvtOpComCollection.Load(entrees, -2))

            For Each f As FichierOpCom In files
                f.Selected = True
            Next
            Dim mvts As MvtOpComCollection = MvtOpComCollection.Load(files, 0)

            Assert.Equal({New Date(2015, 2, 10), New Date(2015, 2, 15)}, mvts.Select(Function(m) m.DateMouvement))
            Assert.All(mvts, Sub(m) Assert.Equal(TypeMouvementOpCom.Entree, m.TypeMouvement))
            Assert.Equal(StatutFichierOpCom.Traite, entrees.Statut)
            Assert.Equal(StatutFichierOpCom.EnErreur, sorties.Statut)
            Assert.False(sorties.Selected)
        Finally
            Directory.Delete(root, True)
        End Try
    End Sub

    ' Activity durations are counted in minutes: seconds are dropped, a balance can be negative,
    ' and adding nothing to a duration leaves it as it was.
    <Fact>
    Public Sub ActivityDurationsCountWholeMinutesAndGiveSignedBalances()
        Assert.Equal(1590, New DureeActiviteCL(1, 2, 30, 45).TotalMinutes)

        Dim declaree As New DureeActiviteCL(90)
        Dim attendue As New DureeActiviteCL(120)
        Dim rien As DureeActiviteCL = Nothing
        Dim solde As DureeActiviteCL = declaree - attendue
        Assert.Equal(-30, solde.TotalMinutes)
        Assert.Equal("-0h30", solde.LibelleDuree)
        Assert.Equal(210, (declaree + attendue).TotalMinutes)
        Assert.Equal(90, (declaree + rien).TotalMinutes)
        Assert.Null(rien + declaree)
        Assert.Equal(90, declaree.TotalMinutes)
    End Sub

    ' The working days of the dairy controllers: Monday to Friday less the French public holidays,
    ' month by month, and the year's total.
    <Fact>
    Public Sub WorkingDaysLeaveOutWeekendsAndPublicHolidays()
        Dim jours As InfoAnneeCL = InfoAnneeCL.LoadJoursOuvres("JO", New Annee(2015))

        ' May 2015: 21 weekdays, of which 1 and 8 May, Ascension (14) and Whit Monday (25).
        Assert.Equal("17", jours.Mai)
        Assert.Equal("20", jours.Fevrier)
        Assert.Equal("252", jours.InfoAnnee)
    End Sub

    ' A commune's link to a rendering plant is a row of its own, keyed by the row's id; a Corsican
    ' INSEE code, with a letter, loads as it is.
    <Fact>
    Public Sub CorsicanCommuneLinkToARenderingPlantLoads()
        Dim table As New System.Data.DataTable()
        For Each col As String In {"IdCommune", "CodeInsee", "CdEtabEquarissage", "DtDebut", "DtFin"}
            table.Columns.Add(col, GetType(Object))
        Next
        Dim row As System.Data.DataRow = table.NewRow()
        row("IdCommune") = 12
        row("CodeInsee") = "2A004"
        row("CdEtabEquarissage") = "ATEMAX"
        row("DtDebut") = New Date(2015, 1, 1)
        row("DtFin") = DBNull.Value

        Dim lien = DirectCast(Activator.CreateInstance(GetType(Lordaren.Elevage.Objets.References.EquarissageCommune), System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic, Nothing, {row, 1}, Nothing),
                              Lordaren.Elevage.Objets.References.EquarissageCommune)

        Assert.Equal("2A004", lien.CodeInsee)
        Assert.Equal(12, lien.IdCommune)
    End Sub

    ' The accounting list of a contribution campaign is written to a new workbook, on a sheet named
    ' after the campaign, and saved where the user chose.
    <Fact>
    Public Sub AccountingListOfContributionsIsSavedAsAWorkbook()
        Dim typeCotis As New TypeCotisation() With {.Campagne = New Annee(2015)}
        Dim fichier As String = Path.Combine(Path.GetTempPath(), "cotisations.xls")
        Dim liste As New CotisationListeComptaVersXls(fichier, typeCotis, FactureCollection.NewInstance())

        liste.CreateFile()

        Dim classeur As Excel.Workbook = Excel.Application.Instances.SelectMany(Function(a) a.Workbooks).
            Single(Function(w) w.SavedAs.Contains(fichier))
        Dim feuille As Excel.Worksheet = DirectCast(classeur.Worksheets(1), Excel.Worksheet)
        Assert.StartsWith("Cotis. 2015 | ", feuille.Name)
        Assert.Equal("N° Ordre", feuille.ValueAt(1, 1))
        Assert.Equal("N° Titre", feuille.ValueAt(1, 14))
        Assert.True(classeur.Closed)
    End Sub

End Class
