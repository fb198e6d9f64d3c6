Namespace GallaTor.UI.Core

    ''' <summary>Icons shown beside a status message of a form.</summary>
    Public Enum FormIcons As Integer
        None = 0
        Information
        Loupe
        Import
        Processing
        Disquette
        Imprime
        Ouvrir
        Sablier
        CroixRouge
    End Enum

End Namespace
