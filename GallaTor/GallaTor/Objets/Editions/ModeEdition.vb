Namespace GallaTor.Objets.Editions

    ''' <summary>
    ''' How a document of the history was printed: in a mass printing, one at a time, as a
    ''' reminder of an earlier printing, or as a preview of a file being entered. Stored as an
    ''' integer in the history (TypeEdition).
    ''' </summary>
    Public Enum ModeEdition As Integer
        Masse = 1
        Ponctuelle = 2
        Relance = 3
        AperçuSaisieDossier = 4
    End Enum

End Namespace
