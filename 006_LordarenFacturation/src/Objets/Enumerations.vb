' Two internal enums with a zero NonDefini value, each separating complete from partial modes.
Imports Lordaren.Facturation.Objets
Namespace Objets
    Friend Enum ModeBordereau
        NonDefini = 0
        Complet = 1
        Partiel = 2
    End Enum
    Friend Enum ModeDemandeFacturation
        NonDefini = 0
        Complete = 1
        Partielle = 2
    End Enum
End Namespace
