Namespace GallaTor.Objets.Editions

    ''' <summary>
    ''' Passed to the hooks of a report printed once per element (<see cref="BaseEtatMulti"/>):
    ''' the report clears HasMoreElements once no element is left.
    ''' </summary>
    Public Class EtatMultiPrintEventArgs
        Inherits EventArgs

        Public Sub New()
            HasMoreElements = True
        End Sub

        ''' <summary>True while elements remain to be printed (True at the start).</summary>
        Public Property HasMoreElements As Boolean

    End Class

End Namespace
