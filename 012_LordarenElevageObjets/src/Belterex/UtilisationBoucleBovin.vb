' Ear-tag usage states numbered 0 to 5, plus Autre 9; the default value 0 is Disponible.
Namespace Belterex
   Public Enum UtilisationBoucleBovin
      Disponible
      Utilise
      Perdue
      Détruite
      Reprise
      Transférée
      Autre = 9
   End Enum

End Namespace
