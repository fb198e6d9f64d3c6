' Enumerates three modes; NonDefini comes first, so it is zero and the default value.
Namespace Elevage.Editions.Documents.GaldeNia
    Friend Enum ModeEditionListeTaureauxAdn
        NonDefini
        ToutCheptel
        UniquementSiMalesTrouves
    End Enum
End Namespace
