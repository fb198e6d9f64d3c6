Namespace Objets
End Namespace
