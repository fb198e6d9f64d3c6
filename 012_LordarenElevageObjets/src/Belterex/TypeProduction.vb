Namespace Belterex
    Public Enum TypeProduction
        ''' <summary>
        ''' NonDefini is 0, the default. Laitier is 1, Viande 2, Mixte 3.
        ''' </summary>
        NonDefini
        Laitier
        Viande
        Mixte
    End Enum
End Namespace
