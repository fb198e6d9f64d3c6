Imports Lordaren.Facturation.Objets
Imports GallaTor.Objets.References
Imports GallaTor.Objets.Core
Imports Lordaren.InterServices.Objets
Imports GallaTor.Extensions
Namespace Process.Export
End Namespace
