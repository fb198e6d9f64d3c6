Imports Lordaren.Facturation.Objets
Imports GallaTor.Objets.References
Imports GallaTor.Objets.Core
Imports GallaTor.Data

Namespace Process.Extractions

End Namespace
