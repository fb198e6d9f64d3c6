' Read-write amount with HT, Tva and Ttc decimal components.
Namespace Objets
    Public Interface IMontant
        Property HT As Decimal
        Property Tva As Decimal
        Property Ttc As Decimal
    End Interface
End Namespace
