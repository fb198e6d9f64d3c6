' Base extractor contract: reports whether a year and period call for special billing.
Imports Lordaren.Facturation.Objets
Imports GallaTor.Objets.References

Namespace Process.Extractions
    Public Interface IBaseCommandeExtractor
        Function EstFacturationSpeciale(an As Annee, periode As String) As Boolean
    End Interface
End Namespace
