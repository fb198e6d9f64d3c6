Namespace GallaTor.Objets.Editions

    ''' <summary>
    ''' A publipostage (mail-merge): a document model filled for a list of recipients. Screens
    ''' and their UI workers hold the current publipostage through this interface.
    ''' </summary>
    Public Interface IBasePublipostage
    End Interface

End Namespace
