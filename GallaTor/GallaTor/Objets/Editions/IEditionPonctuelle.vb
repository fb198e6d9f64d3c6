Namespace GallaTor.Objets.Editions

    ''' <summary>A publipostage printed for entities chosen one at a time.</summary>
    Public Interface IEditionPonctuelle(Of T)

        Sub AjouterElement(ByVal entity As T)

        Sub SupprimerElement(ByVal entity As T)

    End Interface

End Namespace
