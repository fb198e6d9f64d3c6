Namespace GallaTor.Objets.Editions

    ''' <summary>
    ''' One printing (rank) of a document of the history, with the answer it waits for.
    ''' </summary>
    Public Interface IEditHistoSuivi

        ''' <summary>Identifier of the document of the history the printing belongs to.</summary>
        Property CodeEditHisto As Integer

        ''' <summary>Rank of the printing (0 for the first one, then 1, 2 ... for the reminders).</summary>
        Property Rang As Byte

        ''' <summary>When the document was printed.</summary>
        Property DateHeureEdition As Date

        ''' <summary>Whether the printing waits for an answer.</summary>
        Property SuiviReponse As Boolean

        ''' <summary>Code of the answer ("RE" once a reminder was sent), empty while none.</summary>
        Property CodeReponse As String

        ''' <summary>When the answer came (Date.MinValue while none).</summary>
        Property DateReponse As Date

    End Interface

End Namespace
