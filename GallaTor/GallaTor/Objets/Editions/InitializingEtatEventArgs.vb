Imports System.ComponentModel

Namespace GallaTor.Objets.Editions

    ''' <summary>
    ''' Asks a report document (<see cref="BaseEtatDocument(Of TEntity)"/>) which report to print
    ''' (<see cref="Etat"/>) before it is filled. Cancel leaves the document out of the run.
    ''' </summary>
    Public Class InitializingEtatEventArgs
        Inherits CancelEventArgs

        Public Sub New(modeEdition As ModeEditionDocument)
            _ModeEdition = modeEdition
        End Sub

        Public ReadOnly Property ModeEdition As ModeEditionDocument

        ''' <summary>The report the document prints.</summary>
        Public Property Etat As BaseEtat

    End Class

End Namespace
