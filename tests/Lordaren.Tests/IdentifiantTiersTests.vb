Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports Lordaren.InterServices.Objets

Public Class IdentifiantTiersTests

    ''' <summary>
    ''' The same digits pass or fail depending on the kind. For Cheptel, eight digits pass with or
    ''' without "FR", and seven digits fail. For EntrepriseBellemex, nine digits pass with or
    ''' without "E", while all zeros or eight digits fail. The kind None refuses everything.
    ''' </summary>
    <Theory>
    <InlineData("40123456", TypeTiersEnum.Cheptel, True)>
    <InlineData("FR40123456", TypeTiersEnum.Cheptel, True)>
    <InlineData("4012345", TypeTiersEnum.Cheptel, False)>
    <InlineData("4012345A", TypeTiersEnum.CheptelOSVosgienne, False)>
    <InlineData("000000001", TypeTiersEnum.EntrepriseBellemex, True)>
    <InlineData("E123456789", TypeTiersEnum.EntrepriseBellemex, True)>
    <InlineData("000000000", TypeTiersEnum.EntrepriseBellemex, False)>
    <InlineData("12345678", TypeTiersEnum.EntrepriseBellemex, False)>
    <InlineData("40123456", TypeTiersEnum.None, False)>
    Public Sub ValidityFollowsTheKindOfTiers(numero As String, kind As TypeTiersEnum, valid As Boolean)
        Assert.Equal(valid, New IdentifiantTiers(numero, kind).IsValid)
    End Sub

    <Fact>
    Public Sub KindDecidesHeaderAndFormatting()
        Dim cheptel As New IdentifiantTiers("FR01234567", TypeTiersEnum.Cheptel)
        Dim entreprise As New IdentifiantTiers("E123456789", TypeTiersEnum.EntrepriseBellemex)

        ' For a herd, Numero drops the "FR" header, but the formatted form puts it back, grouped
        ' 2-3-3: "FR 01 234 567".
        Assert.Equal("01234567", cheptel.Numero)
        Assert.Equal("FR 01 234 567", cheptel.IdentifiantTiersFormatted)
        Assert.Equal("123456789", entreprise.NumeroSansEntete)
        ' For an enterprise, Numero keeps the "E" header and NumeroSansEntete drops it.
        Assert.Equal("E123456789", entreprise.Numero)
        ' GlobalId is the kind's name and Numero joined by a dash.
        Assert.Equal("EntrepriseBellemex-E123456789", entreprise.GlobalId)
        ' An invalid number is formatted as a fixed marker rather than throwing.
        Assert.Equal("# NON VALIDE #", New IdentifiantTiers("123", TypeTiersEnum.EntrepriseBellemex).IdentifiantTiersFormatted)
    End Sub

    <Fact>
    Public Sub SameNumberOfAnotherKindIsAnotherTiers()
        Dim a As New IdentifiantTiers("40123456", TypeTiersEnum.Cheptel)

        ' Equality needs both the number and the kind to match. For one kind, ordering follows the
        ' number: 40123456 sorts before 40123457.
        Assert.True(a = New IdentifiantTiers("40123456", TypeTiersEnum.Cheptel))
        Assert.True(a <> New IdentifiantTiers("40123456", TypeTiersEnum.CheptelOSVosgienne))
        Assert.True(a < New IdentifiantTiers("40123457", TypeTiersEnum.Cheptel))
    End Sub

    <Fact>
    Public Sub SerializationRoundTripKeepsEveryField()
        Dim original As New IdentifiantTiers("FR67123456", TypeTiersEnum.CheptelOSVosgienne, " 0042 ")
        Dim formatter As New BinaryFormatter()
        Dim restored As IdentifiantTiers
        Using stream As New MemoryStream()
            formatter.Serialize(stream, original)
            stream.Position = 0
            restored = DirectCast(formatter.Deserialize(stream), IdentifiantTiers)
        End Using

        ' The BinaryFormatter round trip and Copy are held to the same checks, including the
        ' equality operator.
        For Each copy As IdentifiantTiers In {restored, original.Copy()}
            Assert.Equal(original.UniqueId, copy.UniqueId)
            Assert.Equal(original.GlobalId, copy.GlobalId)
            Assert.Equal(original.IdentifiantTiersFormatted, copy.IdentifiantTiersFormatted)
            Assert.True(original = copy)
        Next
    End Sub

    <Fact>
    Public Sub TwoMissingIdentifiersAreEqual()
        ' The operators accept Nothing on both sides, and two Nothings count as equal.
        Dim none As IdentifiantTiers = Nothing
        Assert.True(none = Nothing)
        Assert.False(none <> Nothing)
    End Sub

    <Fact>
    Public Sub ImportedRowWithoutIdIsAnUnknownTiers()
        Dim col As ImportTiersCollection = ImportTiersCollection.NewInstance(TypeTiersEnum.Cheptel)
        ' A row built without any identifier, added to a Cheptel collection, reports its tiers as
        ' not valid.
        col.Add(New ImportTiers())
        Assert.False(col(0).TiersIsValid)
    End Sub

End Class
