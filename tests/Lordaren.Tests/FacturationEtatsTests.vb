Imports Lordaren.Facturation.Objets

Public Class FacturationEtatsTests

    ' Two amounts holding the same figures in other places are different amounts: 1 HT with 2
    ' of VAT is not 2 HT with 1 of VAT, even though both are 3 TTC.
    <Fact>
    Public Sub AmountsWithTheSameFiguresInOtherPlacesAreNotEqual()
        Dim premier As New Montant With {.HT = 1D, .Tva = 2D, .Ttc = 3D}
        Dim second As New Montant With {.HT = 2D, .Tva = 1D, .Ttc = 3D}
        Dim pareil As New Montant With {.HT = 1D, .Tva = 2D, .Ttc = 3D}

        Assert.False(premier.Equals(second))
        Assert.True(premier.Equals(pareil))
    End Sub

End Class
