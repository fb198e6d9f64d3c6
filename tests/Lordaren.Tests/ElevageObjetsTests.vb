Imports System.Data
Imports System.IO
Imports System.Reflection
Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.Elevage.Objets.Belterex.DictionarySpecialized
Imports Lordaren.Elevage.Objets.OpCom

Public Class ElevageObjetsTests

    ' A processed Op'Com file is archived beside itself under the extension .old, also when its
    ' name has no extension.
    <Fact>
    Public Sub ProcessedOpComFileWithoutExtensionIsArchivedAsOld()
        Dim root As String = Path.Combine(Path.GetTempPath(), "opcom-" & Guid.NewGuid().ToString("N"))
        Dim semaine As String = Path.Combine(root, "An_2015", "Sem07")
        Try
            Directory.CreateDirectory(semaine)
            ' Week 2015-W07 runs from Monday 9 to Sunday 15 February.
            File.WriteAllLines(Path.Combine(semaine, "ENTREES"), {"FR67123456;10;FR67999999;OP1;FR1234567890;FR67555555"})

            Dim files As FichierOpComCollection = FichierOpComCollection.Load(New DirectoryInfo(root), "ENTREES", "SORTIES", FindFilesOpComMode.StructureAnneeSemaine)
            Dim entrees As FichierOpCom = files.Single()
            entrees.Selected = True
            Assert.Single(MvtOpComCollection.Load(files, 0))

            Assert.True(entrees.Archiver())
            Assert.Equal({"ENTREES.old"}, Directory.GetFiles(semaine).Select(Function(f) Path.GetFileName(f)))
        Finally
            Directory.Delete(root, True)
        End Try
    End Sub

    ' A lactation row carries totals of several thousand kilos; they load as they are.
    <Fact>
    Public Sub LactationWithUsualMilkTotalsLoads()
        Dim table As New DataTable()
        For Each col As String In {"Pays", "Bovin", "NomBovi", "Race", "UL", "NuLact", "CaNoQu", "TyQuLa", "DuLact", "LaToLa", "MGToLa", "MPToLa", "TBTOLA", "TPToLa", "MSUToLa",
                                   "LA305L", "MG305L", "MP305L", "TB305L", "TP305L", "MSU305", "Velage", "DaTariss1", "NomPere", "Cheptel", "DaTaDe", "Departement", "DtNaissance"}
            table.Columns.Add(col, GetType(Object))
        Next
        Dim row As DataRow = table.NewRow()
        row("NuLact") = 2
        row("DuLact") = 305
        row("LaToLa") = 9150
        row("MSUToLa") = 40500
        row("LA305L") = 8500

        Dim lactation As Lactation = DirectCast(Activator.CreateInstance(GetType(Lactation), BindingFlags.Instance Or BindingFlags.NonPublic, Nothing, {row, 0}, Nothing), Lactation)

        Assert.Equal(8500, lactation.Ref305Lait)
        Assert.Equal(40500, lactation.BrutMsu)
    End Sub

    ' A copy of an animal keeps its own fields, read back after those of every animal.
    <Fact>
    Public Sub BovinCopyKeepsItsGeneticReference()
        Dim table As New DataTable()
        For Each col As String In {"CpBovin", "NumBovin", "Sexe", "Nom", "DtNaissance", "CpNaisseur", "NumNaisseur", "NumTravail", "TypeRacial", "CpMere", "NumMere",
                                   "TypeRacialMere", "TypeRacialPere", "DatePremVelage", "CpPere", "NumPere", "DernRefGen", "DernDateRefGen"}
            table.Columns.Add(col, GetType(Object))
        Next
        Dim row As DataRow = table.NewRow()
        row("CpBovin") = "FR"
        row("NumBovin") = "6712345678"
        row("Sexe") = "F"
        row("Nom") = "MARGUERITE"
        row("DtNaissance") = New Date(2012, 3, 14)
        row("DernRefGen") = "REF2015"
        row("DernDateRefGen") = New Date(2015, 6, 1)

        Dim bovin As Bovin = DirectCast(Activator.CreateInstance(GetType(Bovin), BindingFlags.Instance Or BindingFlags.NonPublic, Nothing, {row, 0}, Nothing), Bovin)
        Dim copie As Bovin = bovin.Copy()

        Assert.Equal("MARGUERITE", copie.Nom)
        Assert.Equal("REF2015", copie.DerniereReferenceGenetique)
        Assert.Equal(New Date(2015, 6, 1), copie.DateDerniereReferenceGenetique)
    End Sub

    ' The count of a product over a period in a department compares the first two characters of the
    ' herd numbers with the department, so the department goes out as its two-digit number, with
    ' its leading zero.
    <Fact>
    Public Sub ProductCountInADepartmentSendsTheDepartmentNumber()
        Dim sent As String = SavedCommands.CommandsSent(
            Sub() LigneCdeOvinCaprinCollection.GetCountProduitPeriode("Pince Fet", New Date(2017, 1, 11), New Date(2019, 12, 31), GallaTor.Objets.References.Departement._05))

        Assert.Contains("@Departement = 05", sent)
    End Sub

    ' The milking-robot protocols (second code R) count as robot whatever their number of passes.
    <Fact>
    Public Sub RobotProtocolsOfSixAndEightPassesAreRobot()
        Assert.Equal(TypageProtocolePeseeCL.AR6, TypeProtocolePeseeCLDictionary.GetTypeContratCL("A", "R", "6", False))
        Assert.True(TypeProtocolePeseeCLDictionary.EstProtocoleRobot(TypageProtocolePeseeCL.AR6))
        Assert.True(TypeProtocolePeseeCLDictionary.EstProtocoleRobot(TypageProtocolePeseeCL.AR8))
        Assert.True(TypeProtocolePeseeCLDictionary.EstProtocoleRobot(TypageProtocolePeseeCL.BR6))
    End Sub

    ' Two animals whose country codes differ only in letter case still differ by their national
    ' number.
    <Fact>
    Public Sub BovinIdentifiersWithCountryCodesDifferingInCaseCompareByNationalNumber()
        Dim a As New Lordaren.Elevage.Objets.Belterex.IdentifiantBovin("FR", "6700000001")
        Dim b As New Lordaren.Elevage.Objets.Belterex.IdentifiantBovin("fr", "6700000002")
        Assert.False(a = b)
        Assert.True(a < b)
        Assert.Equal(0, a.CompareTo(New Lordaren.Elevage.Objets.Belterex.IdentifiantBovin("fr", "6700000001")))
    End Sub

End Class
