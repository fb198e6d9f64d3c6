Namespace GallaTor.Objets.Core

    ''' <summary>What the saving of an entity did in the database.</summary>
    Public Enum SaveAction As Integer
        ''' <summary>Nothing to save.</summary>
        NoAction = 0
        Insert = 1
        Update = 2
        Delete = 3
    End Enum

End Namespace
