' Animal types: NonDefini 0, Genisse 1, Vache 2 and Male 3.
Namespace Belterex
   Public Enum TypeAnimal
      NonDefini
      Genisse
      Vache
      Male
   End Enum
End Namespace
