' Kind of line written to a Bellemex export: article, header or footer.
Imports GallaTor.Objets.Core
Imports GallaTor.WordManaging
Namespace Process.Export
    Public Enum TypeLigneExportBellemex
        Article
        Entete
        Pied
    End Enum

End Namespace
