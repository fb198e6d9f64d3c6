Namespace GallaTor.UI.Core

    ''' <summary>Kind of a message shown through <see cref="IUserMessageDisplay.ShowMessage"/>.</summary>
    Public Enum UserMessageKind
        Information = 0
        Warning = 1
        Critical = 2
    End Enum

End Namespace
