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
        Ajouté = 1
        CreationObjet = 1
        Modification = 2
        Update = 2
        Modifie = 2
        Modifié = 2
        ModificationObjet = 2
        Sauvegarde = 2
        Suppression = 3
        Delete = 3
        Supprime = 3
        ''' <summary>Saisie abandonnée : l'objet a été relu sans enregistrer les changements.</summary>
        Abandon = 4
        Annulé = 4
        AnnulationValidationObjet = 4
        ''' <summary>Objet relu depuis la base.</summary>
        Lecture = 5
        ''' <summary>Objet validé (contrôles passés) sans être encore enregistré.</summary>
        Validation = 6
    End Enum

End Namespace
