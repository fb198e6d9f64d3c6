' Article rounding mode: exact value (0) or rounded value (1).
Namespace Objets
    Friend Enum ModeArrondiArticle
        Exact = 0
        Arrondi = 1
    End Enum
End Namespace
