Imports Lordaren.Facturation.Objets
Imports GallaTor.Objets.References
Imports GallaTor.Objets.Core
Imports GallaTor.UI.Core
Imports Lordaren.InterServices.Objets

Namespace Objets

End Namespace
