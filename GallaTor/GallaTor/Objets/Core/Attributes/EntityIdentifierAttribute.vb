Namespace GallaTor.Objets.Core.Attributes

    ''' <summary>
    ''' Marque la propriété qui porte l'identifiant de l'entité.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Property, AllowMultiple:=False, Inherited:=True)>
    Public NotInheritable Class EntityIdentifierAttribute
        Inherits Attribute
    End Class

End Namespace
