Namespace Belterex
    Public Enum TypeProduction
        ''' <summary>
        ''' NonDefini is 0, the default. Laitier is 1, Viande 2, Mixte 3.
        ''' </summary>
        NonDefini
        Laitier
        Viande
        Mixte
        ' Names of the EDE 67 codes (stored 1 lait, 2 viande, 3 mixte) that the callers use.
        BV = Laitier
        BL = Viande
        BIM = Mixte
        Aucune = NonDefini
        Lait = Laitier
    End Enum
End Namespace
