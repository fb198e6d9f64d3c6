Namespace GallaTor.Objets.Core

    ''' <summary>
    ''' Booléen à trois états pour les filtres : faux, vrai, ou indifférent (valeur inconnue ou
    ''' tous les éléments). Les synonymes partagent la valeur de leur état. Les valeurs sont celles que
    ''' les appelants comparent et transmettent (0, -1, -2).
    ''' </summary>
    Public Enum TriState As Integer
        [False] = 0
        Non = 0
        Faux = 0
        IsFalse = 0
        OnlyFalse = 0
        [True] = -1
        Oui = -1
        IsTrue = -1
        OnlyTrue = -1
        Null = -2
        None = -2
        IsNull = -2
        Empty = -2
        Tous = -2
        Indifferent = -2
        UnknownOrAll = -2
        UseDefault = -2
    End Enum

End Namespace
