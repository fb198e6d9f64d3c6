Namespace GallaTor.Objets.Editions

    ''' <summary>The entity a publipostage has just printed or saved (<see cref="Current"/>).</summary>
    Public Class EntityEventArgs(Of TEntity)
        Inherits EventArgs

        Public Sub New(current As TEntity)
            _Current = current
        End Sub

        Public ReadOnly Property Current As TEntity

    End Class

End Namespace
