Imports Lordaren.Facturation.Objets
Namespace Objets

End Namespace
