' Document kinds with fixed values 1 to 3, and NonDefini as the zero default.
Namespace Forms.Compta
Public Enum TypeFactDoc
    NonDefini = 0
    DetailTitre = 1
    AvisPrelevement = 2
    LettreAbandonCvo = 3
End Enum
End Namespace
