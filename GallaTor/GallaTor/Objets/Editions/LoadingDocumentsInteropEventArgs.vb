Imports System.ComponentModel

Namespace GallaTor.Objets.Editions

    ''' <summary>
    ''' Asks an Office document which template to open (<see cref="ModeleFileName"/>) before it is
    ''' filled. Cancel leaves the document out of the run.
    ''' </summary>
    Public Class LoadingDocumentsInteropEventArgs
        Inherits CancelEventArgs

        Public Sub New(modeEdition As ModeEditionDocument)
            _ModeEdition = modeEdition
        End Sub

        Public ReadOnly Property ModeEdition As ModeEditionDocument

        ''' <summary>Full path of the template the document is opened from.</summary>
        Public Property ModeleFileName As String

        Public Property Handled As Boolean

    End Class

End Namespace
