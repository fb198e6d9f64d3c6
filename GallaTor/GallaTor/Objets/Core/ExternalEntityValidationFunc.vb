Namespace GallaTor.Objets.Core

    ''' <summary>A check that the caller adds to an entity's validation; False refuses the saving.</summary>
    Public Delegate Function ExternalEntityValidationFunc() As Boolean

End Namespace
