Namespace GallaTor.Objets.Core

    ''' <summary>
    ''' Objet capable de fournir une copie indépendante de lui-même.
    ''' </summary>
    Public Interface ICopyable(Of T)
        Function Copy() As T
    End Interface

End Namespace
