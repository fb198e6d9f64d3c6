' Potential bull types, numbered 0 to 3; NonDefini is the default value.
Namespace Belterex.Statistiques
   Public Enum TypeTaureauPotentiel
      NonDefini
      AdnConnu
      Taureau
      Male
   End Enum
End Namespace
