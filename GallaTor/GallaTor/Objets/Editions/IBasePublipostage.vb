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

        ''' <summary>Prints the document for the selected recipients, the answers followed or not.</summary>
        Sub Print(ByVal avecSuiviReponse As Boolean)

        ''' <summary>
        ''' Prints the document for the selected recipients; the printer is the one of
        ''' <paramref name="ePrinter"/> or, when Nothing and <paramref name="choosePrinter"/> is
        ''' True, the one the user chooses.
        ''' </summary>
        Sub Print(ByVal avecSuiviReponse As Boolean, ByVal choosePrinter As Boolean, ByVal ePrinter As GallaTor.UI.Core.ChoosePrinterEventArgs)

        ''' <summary>Prints again the document of the history shown by <paramref name="edit"/>.</summary>
        Sub Reedition(ByVal edit As IEditHistoView)

        ''' <summary>The recipients loaded for a mass or one-off printing.</summary>
        ReadOnly Property UntypedItems As GallaTor.Objets.Core.IEntityCollection

        ''' <summary>The printed documents waiting for an answer.</summary>
        ReadOnly Property UntypedAttenteReponseItems As GallaTor.Objets.Core.IEntityCollection

        ''' <summary>The printed documents to remind.</summary>
        ReadOnly Property UntypdedRelanceItems As GallaTor.Objets.Core.IEntityCollection

        ''' <summary>A mass search found recipients.</summary>
        Event EditMasseLoaded As EventHandler

        ''' <summary>A mass search found nothing.</summary>
        Event NoMasseData As EventHandler

        ''' <summary>A search of the documents to remind found some.</summary>
        Event RelanceDataLoaded As EventHandler

        ''' <summary>A search of the documents to remind found nothing.</summary>
        Event NoRelanceData As EventHandler

        ''' <summary>A search of the documents waiting for an answer found some.</summary>
        Event ReponseDataLoaded As EventHandler

        ''' <summary>A search of the documents waiting for an answer found nothing.</summary>
        Event NoReponseData As EventHandler

    End Interface

End Namespace
