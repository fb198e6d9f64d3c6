Namespace GallaTor.Objets.Core

    ''' <summary>
    ''' Action réalisée sur un objet métier, transmise aux abonnés d'un évènement de mise à jour.
    ''' </summary>
    Public Enum ActionRealiseSurObjet As Integer
        Aucune = 0
        None = 0
        Creation = 1
        Ajout = 1
        Add = 1
        Create = 1
        Insert = 1
        Modification = 2
        Update = 2
        Modifie = 2
        Suppression = 3
        Delete = 3
        Supprime = 3
    End Enum

End Namespace
