Namespace GallaTor.Objets.Editions

    ''' <summary>
    ''' How a group of documents treats the follow-up of the answers: none, a new follow-up for
    ''' each printing, or the follow-ups already kept in the database.
    ''' </summary>
    Public Enum SuiviBehaviour As Integer
        NoSuivi = 0
        AvecSuivi = 1
        LoadSuiviFromDatabase = 2
    End Enum

End Namespace
