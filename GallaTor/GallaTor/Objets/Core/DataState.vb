Namespace GallaTor.Objets.Core

    ''' <summary>
    ''' Etat d'une entité par rapport à la base de données. Plusieurs noms désignent le même état
    ''' (par exemple Added, Create, Insert et AddedPending) : les valeurs comptent, pas les noms.
    ''' </summary>
    Public Enum DataState As Integer
        ''' <summary>Identique à la base (ou rien à enregistrer).</summary>
        Unchanged = 0
        NoChanges = 0
        Pristine = 0
        None = 0
        Unmodified = 0
        Existing = 0
        ''' <summary>Nouvelle entité, pas encore insérée.</summary>
        Added = 1
        AddedPending = 1
        Create = 1
        Insert = 1
        Inserting = 1
        Creating = 1
        Creation = 1
        Adding = 1
        [New] = 1
        EstNouveau = 1
        Nouveau = 1
        NewEntity = 1
        ''' <summary>Entité existante modifiée depuis son chargement.</summary>
        Modified = 2
        Update = 2
        Updated = 2
        ''' <summary>Entité marquée pour suppression (ou supprimée).</summary>
        Deleted = 3
        Delete = 3
        ToBeDeleted = 3
        ToDelete = 3
        Supprimee = 3
        Supprime = 3
        SuppressionEffectuee = 3
        Removed = 3
        DbDeleted = 3
        DeletedNotSaved = 3
    End Enum

End Namespace
