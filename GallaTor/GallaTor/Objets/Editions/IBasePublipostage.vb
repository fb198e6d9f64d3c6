Namespace GallaTor.Objets.Editions

    ''' <summary>
    ''' A publipostage (mail-merge): a document model filled for a list of recipients. Screens
    ''' and their UI workers hold the current publipostage through this interface.
    ''' </summary>
    Public Interface IBasePublipostage
        Inherits GallaTor.Data.IDataProcesssingEvents

        ''' <summary>Whether the printed documents wait for an answer (kept in the history with a follow-up).</summary>
        Property AvecSuiviReponse As Boolean

        ''' <summary>Whether the user may choose to follow the answers up or not.</summary>
        ReadOnly Property AutoriseChoixSuivi As Boolean

        ''' <summary>True while the documents are being printed.</summary>
        ReadOnly Property IsPrinting As Boolean

        ''' <summary>Number of recipients loaded.</summary>
        ReadOnly Property NombreTotal As Integer

        ''' <summary>Number of recipients selected for printing.</summary>
        ReadOnly Property NombreTotalSelectionne As Integer

        ''' <summary>Number of documents loaded for a reminder.</summary>
        ReadOnly Property NombreTotalRelance As Integer

        ''' <summary>Number of documents selected for a reminder.</summary>
        ReadOnly Property NombreTotalRelanceSelectionne As Integer

        ''' <summary>Prints the document for the selected recipients.</summary>
        Sub Print()

        ''' <summary>Prints the reminder for the selected documents.</summary>
        Sub PrintRelance()

        ''' <summary>Selects every recipient.</summary>
        Sub SelectAll()

        ''' <summary>Unselects every recipient.</summary>
        Sub SelectNone()

    End Interface

End Namespace
