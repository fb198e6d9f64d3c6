Imports System.Globalization
Imports System.Threading
Imports GallaTor.Common
Imports Lordaren.Facturation.Objets

Public Class FacturationTests

    ' The barcode printed on a contribution notice (version 2: type, invoice, amount without the
    ' optional part, optional part) is read back when the payment is entered.
    <Fact>
    Public Sub BarcodeVersion2IsReadBackWithItsTotal()
        Dim elements As New CodeBarreCotisationElements With {
            .CodeBarreVersion = CodeBarreCotisationVersion.Version2,
            .CodeTypeCotisation = 12,
            .FactureNumeroOrdre = 45,
            .Montant2 = 80D,
            .Montant3 = 1234.5D}

        Dim sequence As String = CodeBarreCotisationHelper.BuildSequenceCodeBarre(elements)
        ' Fields are separated by '*': the version tag, the type code padded to 4 digits and the
        ' invoice order number padded to 5. Then come Montant3 with two decimals and Montant2
        ' padded to three integer digits.
        Assert.Equal("V2*0012*00045*1234.50*080.00", sequence)

        ' Reading under fr-FR, whose decimal separator is a comma, checks that the point-separated
        ' amounts still parse under that culture.
        Dim lu As CodeBarreCotisationElements = InCulture("fr-FR", Function() CodeBarreCotisationHelper.ParseSequenceCodeBarre(sequence))
        Assert.False(lu.HasError)
        Assert.Equal(CodeBarreCotisationVersion.Version2, lu.CodeBarreVersion)
        Assert.Equal(CShort(45), lu.FactureNumeroOrdre)
        ' Montant1 is the total read back: 1234.50 + 80.00 = 1314.50.
        Assert.Equal(1314.5D, lu.Montant1)
    End Sub

    ''' <summary>
    ''' The first sequence lacks the fifth field and the second names version V9; both come back
    ''' flagged by HasError rather than throwing.
    ''' </summary>
    <Theory>
    <InlineData("V2*0012*00045*1234.50")>
    <InlineData("V9*0012*00045*01234.50")>
    Public Sub BarcodeOfWrongLengthOrVersionIsRefused(sequence As String)
        Dim lu As CodeBarreCotisationElements = InCulture("fr-FR", Function() CodeBarreCotisationHelper.ParseSequenceCodeBarre(sequence))
        Assert.True(lu.HasError)
    End Sub

    <Fact>
    Public Sub VatIsAppliedAsAFractionAndAmountsAdd()
        Dim brut As New Montant With {.HT = 100D}
        ' The rate is a fraction, 0.2 for 20 %. So 100 HT gives 20 of VAT and 120 TTC, and the
        ' discount of 10 HT gives 12 TTC.
        brut.AppliqueTva(0.2D)
        Dim remise As New Montant With {.HT = 10D}
        remise.AppliqueTva(0.2D)

        ' Subtraction works field by field: 100 - 10 = 90 HT and 120 - 12 = 108 TTC.
        Dim net As Montant = brut - remise

        Assert.Equal(20D, brut.Tva)
        Assert.Equal(120D, brut.Ttc)
        Assert.Equal(90D, net.HT)
        Assert.Equal(108D, net.Ttc)
    End Sub

    ' A CVO amount counts one piece per amount with a value; adding an empty amount leaves the count.
    <Fact>
    Public Sub CvoPiecesCountOnlyAmountsWithAValue()
        Dim total As New MontantCvo()
        total.Add(New MontantCvo With {.HT = 12.5D})
        total.Add(New MontantCvo With {.HT = 7.5D})
        ' An amount with no HT adds nothing and no piece, so the total is 12.5 + 7.5 = 20 over 2
        ' pieces.
        total.Add(New MontantCvo())

        Assert.Equal(20D, total.HT)
        Assert.Equal(2, total.NombrePieces)
    End Sub

    <Fact>
    Public Sub UnknownInvoiceStatusIsRefused()
        ' An unknown status code makes the constructor throw InvalidOperationException.
        Assert.Throws(Of InvalidOperationException)(Function() New StatutFacture("ZZ", False))
    End Sub

    ' The direct debit authorisation checks the RIB key, then computes the IBAN from the RIB.
    <Fact>
    Public Sub RibKeyIsCheckedAndGivesTheIban()
        Assert.True(FinanceHelper.CheckRib("20041", "01005", "0500013M026", "06"))
        Assert.False(FinanceHelper.CheckRib("20041", "01005", "0500013M026", "07"))
        ' The IBAN ends with the four RIB fields joined in order, after FR and two check digits. A
        ' bank code of 4 characters instead of 5 throws.
        Assert.Equal("FR1420041010050500013M02606", FinanceHelper.ConvertirRibVersIban("20041", "01005", "0500013M026", "06"))
        Assert.Throws(Of InvalidOperationException)(Function() FinanceHelper.ConvertirRibVersIban("2004", "01005", "0500013M026", "06"))
    End Sub

    ' A GaldeNia milk-recording billing line is copied (serialized and read back) with its
    ' advice counts and its Cetomir choice, and the fields after them stay in step.
    <Fact>
    Public Sub GaldeNiaMilkRecordingLineKeepsItsAdviceCountsAndCetomirWhenCopied()
        ' FormatterServices builds the line without running any constructor, so no server is read;
        ' the private fields are then set by reflection.
        Dim ligne As Lordaren.Facturation.Objets.Extractions.GaldeNia.ControleLaitierGaldeNia =
            CType(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(Lordaren.Facturation.Objets.Extractions.GaldeNia.ControleLaitierGaldeNia)),
                  Lordaren.Facturation.Objets.Extractions.GaldeNia.ControleLaitierGaldeNia)
        For Each champ In {New KeyValuePair(Of String, Object)("_NbConseilCalcule", 2D),
                           New KeyValuePair(Of String, Object)("_NbConseilFacture", 3D),
                           New KeyValuePair(Of String, Object)("_NbLocationPreleveurRobot", 1D),
                           New KeyValuePair(Of String, Object)("_AvecCetomir", True)}
            GetType(Lordaren.Facturation.Objets.Extractions.GaldeNia.ControleLaitierGaldeNia).GetField(champ.Key, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(ligne, champ.Value)
        Next
        ' The comment is set through its property, so the copy is also checked for a field other
        ' than the four set by reflection.
        ligne.Commentaire = "Relevé de mai"

        Dim copie = ligne.Copy()

        Assert.Equal(2D, copie.NombreConseilCalcule)
        Assert.Equal(3D, copie.NombreConseilFacture)
        Assert.Equal(1D, copie.NombreLocationPreleveurRobot)
        Assert.Equal("Relevé de mai", copie.Commentaire)
        Assert.True(copie.AvecCetomir)
    End Sub

    ''' <summary>
    ''' The thread culture is swapped only for the call and restored in Finally, even when the
    ''' action throws, so later tests keep their culture.
    ''' </summary>
    Private Shared Function InCulture(Of T)(name As String, action As Func(Of T)) As T
        Dim previous As CultureInfo = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New CultureInfo(name)
        Try
            Return action()
        Finally
            Thread.CurrentThread.CurrentCulture = previous
        End Try
    End Function

End Class
