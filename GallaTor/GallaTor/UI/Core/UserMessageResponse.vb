Namespace GallaTor.UI.Core

    ''' <summary>
    ''' Answer given to a <see cref="UserMessage"/> question. The French names are aliases of the
    ''' English ones, so either spelling compares equal to the same answer.
    ''' </summary>
    Public Enum UserMessageResponse
        None = 0
        OK = 1
        Cancel = 2
        Yes = 6
        No = 7
        Oui = Yes
        Non = No
        Annuler = Cancel
        Repond_Yes = Yes
    End Enum

End Namespace
