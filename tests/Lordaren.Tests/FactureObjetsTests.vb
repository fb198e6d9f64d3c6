Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports GallaTor.Objets.References
Imports Lordaren.Facturation.Objets

Public Class FactureObjetsTests

    Private Shared Function Detail(cotisation As Integer, categorie As Integer, quantite As Decimal, debut As Date, fin As Date) As DetailCotisationVolaille
        Return New DetailCotisationVolaille With {
            .CodeCotisation = cotisation,
            .CodeCategorieAtmVolaille = categorie,
            .CodeTypeVolaille = "POUL",
            .Quantite = quantite,
            .DateDebutPeriode = debut,
            .DateFinPeriode = fin}
    End Function

    ' Poultry details of a contribution: two different details are not equal, and merging a
    ' period without an end date into a dated one leaves the merged period open-ended.
    <Fact>
    Public Sub PoultryDetailsCompareByValueAndMergeKeepsAnOpenEnd()
        Dim a = Detail(1, 2, 10D, #1/1/2024#, #3/31/2024#)
        Dim b = Detail(2, 1, 10D, #1/1/2024#, #3/31/2024#)
        Assert.False(a.Equals(b))
        Assert.True(a <> b)
        Assert.True(a = Detail(1, 2, 10D, #1/1/2024#, #3/31/2024#))

        Dim dated = Detail(1, 2, 10D, #1/1/2024#, #3/31/2024#)
        Dim merged = dated + Detail(1, 2, 5D, #2/1/2024#, Date.MinValue)
        Assert.Equal(15D, merged.Quantite)
        Assert.Equal(#1/1/2024#, merged.DateDebutPeriode)
        Assert.Equal(Date.MinValue, merged.DateFinPeriode)
    End Sub

    ' The crisis-fund quantity of a poultry detail list survives a serialization round trip.
    <Fact>
    Public Sub PoultryDetailListKeepsItsCrisisQuantityThroughSerialization()
        Dim original As DetailCotisationVolailleCollection = DetailCotisationVolailleCollection.NewInstance()
        original.QuantiteCaisseCoupDur = 2500D

        Dim restored As DetailCotisationVolailleCollection
        Using stream As New MemoryStream()
            Dim formatter As New BinaryFormatter()
            formatter.Serialize(stream, original)
            stream.Position = 0
            restored = DirectCast(formatter.Deserialize(stream), DetailCotisationVolailleCollection)
        End Using

        Assert.Equal(2500D, restored.QuantiteCaisseCoupDur)
    End Sub

    ' A new contribution whose articles were never read is copied (a serialization round trip)
    ' with its comment.
    <Fact>
    Public Sub ContributionWhoseArticlesWereNeverReadIsCopied()
        Dim cotisation As New Cotisation(New TypeCotisation With {.Campagne = New Annee(2024)})
        cotisation.Commentaire = "Appel 2024"

        Dim copie = cotisation.Copy()

        Assert.Equal("Appel 2024", copie.Commentaire)
    End Sub

    ' A milk-recording extraction row keeps its comment and its Cetomir option through a copy
    ' (a serialization round trip): the advice counts written before them are read back in step.
    <Fact>
    Public Sub MilkRecordingRowKeepsItsCommentAndCetomirThroughACopy()
        Dim row = DirectCast(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(Lordaren.Facturation.Objets.Extractions.FenbeLor.ControleLaitierFenbeLor)), Lordaren.Facturation.Objets.Extractions.FenbeLor.ControleLaitierFenbeLor)
        row.Commentaire = "Vaches taries en juin"
        row.AvecCetomir = True

        Dim copie = row.Copy()

        Assert.Equal("Vaches taries en juin", copie.Commentaire)
        Assert.True(copie.AvecCetomir)
    End Sub

    ' A Muse remainders file that sits in the current directory is read without being
    ' overwritten or deleted by the working copy of the import.
    <Fact>
    Public Sub MuseRemaindersFileInTheCurrentDirectoryIsKept()
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(folder)
        Dim museFile As String = IO.Path.Combine(folder, "restes.csv")
        Dim header As String = "Etablissement;Comptabilite;Exercice;Code_journal;Numero_de_brouilard;Mois_comptable;Libelle_ecriture;Compte_impute;" &
            "Libelle_du_compte;Lettrage;Nature_de_tiers;Code_tiers;Raison_sociale;Date_d_ecriture;Montant_debit;Montant_credit"
        IO.File.WriteAllText(museFile, header & Environment.NewLine)
        Dim previous As String = IO.Directory.GetCurrentDirectory()
        Try
            IO.Directory.SetCurrentDirectory(folder)
            Assert.Empty(ResteMuseImportCollection.Load(New FileInfo(museFile)))
        Finally
            IO.Directory.SetCurrentDirectory(previous)
        End Try

        Assert.Equal(header & Environment.NewLine, IO.File.ReadAllText(museFile))
        IO.Directory.Delete(folder, True)
    End Sub

End Class
