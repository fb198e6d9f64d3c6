Namespace GallaTor.Objets.Editions

    ''' <summary>A publipostage whose printed documents can be reminded (printed again as a reminder).</summary>
    Public Interface IEditionRelance

        ''' <summary>
        ''' Searches the documents to remind: at most <paramref name="maxRecords"/>, last sent at
        ''' least <paramref name="nbJoursDernierEnvoi"/> days ago.
        ''' </summary>
        Sub RechercheRelance(ByVal maxRecords As Integer, ByVal nbJoursDernierEnvoi As Integer)

        Sub AjouterElementRelance(ByVal edit As BaseEditHisto)

        Sub SupprimerElementRelance(ByVal edit As BaseEditHisto)

    End Interface

End Namespace
