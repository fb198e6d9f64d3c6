Imports Lordaren.Facturation.Objets
Imports GallaTor.Data
Imports GallaTor.SqlServer
Imports GallaTor.Objets.Core
Namespace Data
End Namespace
