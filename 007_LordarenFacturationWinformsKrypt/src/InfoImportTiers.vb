''' <summary>
''' Public class with no members, so it carries no data or behaviour.
''' </summary>
Public Class InfoImportTiers

End Class
