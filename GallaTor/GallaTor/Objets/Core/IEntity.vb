Namespace GallaTor.Objets.Core

    ''' <summary>
    ''' Entité métier désignée dans les messages par son type et son identité.
    ''' </summary>
    Public Interface IEntity

        ReadOnly Property IdentiteEntiteMetier As String

        ReadOnly Property TypeEntiteMetier As String

    End Interface

End Namespace
