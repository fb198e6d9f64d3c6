Namespace GallaTor.Objets.Core

    ''' <summary>
    ''' Mode d'un écran ou d'un modèle de mise à jour d'un objet : aucun, lecture seule, création
    ''' ou modification. Plusieurs noms désignent le même mode : les fichiers les emploient tous.
    ''' </summary>
    Public Enum ModeMajObjet
        Aucun = 0
        None = 0
        Undefini = 0
        Vide = 0
        Initialise = 0
        Lecture = 1
        Consultation = 1
        View = 1
        Creation = 2
        CreationObjet = 2
        Ajout = 2
        Add = 2
        Create = 2
        Insertion = 2
        Nouveau = 2
        Modification = 3
        Modif = 3
        Modifier = 3
        Modify = 3
        Edit = 3
        Update = 3
        MAJ = 3
    End Enum

End Namespace
