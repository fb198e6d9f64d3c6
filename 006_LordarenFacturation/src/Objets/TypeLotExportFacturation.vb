' Base type of an export lot: billing request or bordereau, zero when unset.
Imports Lordaren.Facturation.Objets
Imports GallaTor.Objets.References

Namespace Objets
    Public Enum TypeLotExportFacturation
        NonDefini = 0
        DemandeFacturation = 1
        Bordereau = 2
    End Enum
End Namespace
