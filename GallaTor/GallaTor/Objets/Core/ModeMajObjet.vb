Namespace GallaTor.Objets.Core

    ''' <summary>
    ''' Mode d'un écran ou d'un contrôle de mise à jour d'un objet métier. Plusieurs noms désignent
    ''' le même mode (par exemple Creation, Ajout, Nouveau et Insertion) : les valeurs comptent, pas
    ''' les noms.
    ''' </summary>
    Public Enum ModeMajObjet As Integer
        ''' <summary>Aucun objet en cours.</summary>
        Aucun = 0
        None = 0
        Undefini = 0
        Vide = 0
        Initialise = 0
        ''' <summary>Objet affiché sans modification possible.</summary>
        Lecture = 1
        Consultation = 1
        View = 1
        ''' <summary>Nouvel objet, pas encore enregistré.</summary>
        Creation = 2
        CreationObjet = 2
        Create = 2
        Ajout = 2
        Add = 2
        Insertion = 2
        Nouveau = 2
        ''' <summary>Objet existant en cours de modification.</summary>
        Modification = 3
        Modif = 3
        Modifier = 3
        Modify = 3
        Edit = 3
        Update = 3
        MAJ = 3
    End Enum

End Namespace
