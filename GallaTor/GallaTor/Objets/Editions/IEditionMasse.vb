Namespace GallaTor.Objets.Editions

    ''' <summary>A publipostage printed for many entities at once, found by a search.</summary>
    Public Interface IEditionMasse

        ''' <summary>Searches the entities to print (at most <paramref name="maxRecords"/>, 0 for no limit).</summary>
        Sub RechercheEditMasse(ByVal maxRecords As Integer)

    End Interface

End Namespace
