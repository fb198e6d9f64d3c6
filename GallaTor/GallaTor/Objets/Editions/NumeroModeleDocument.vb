Namespace GallaTor.Objets.Editions

    ''' <summary>
    ''' Number of the template variant a document prints with, when one year of a group prints the
    ''' same document several times (one template per department, with or without a refund, …).
    ''' The documents compare it with numbers (0 for the default template, 1, 2, 3 …), and the
    ''' groups name the same numbers in their own words: Doc01, Num01, N1, SansCieDeforestation
    ''' … are template 1 of their document. Never stored nor shown.
    ''' </summary>
    Public Enum NumeroModeleDocument As Integer
        ''' <summary>No number given: a document with a value it does not handle prints nothing.</summary>
        Invalide = -1

        ''' <summary>The document's default template.</summary>
        Defaut = 0
        Aucun = 0
        NonDefini = 0
        Modele0 = 0
        Origine = 0
        RAPEL = 0

        Modele1 = 1
        Modele01 = 1
        Doc01 = 1
        Num01 = 1
        N1 = 1
        RelevePreleveSansRemise = 1
        SansCieDeforestation = 1
        AppelCotisationChair = 1
        AppelCotisationChairQuareliaVolaille = 1

        Modele2 = 2
        Modele02 = 2
        Doc02 = 2
        Num02 = 2
        N2 = 2
        RelevePreleveAvecRemise = 2
        AvecCieDeforestation = 2
        AppelCotisationLabel = 2
        AppelCotisationLabelQuareliaVolaille = 2

        Modele3 = 3
        Doc03 = 3
        FactureInterne = 3

        Modele4 = 4
        Doc04 = 4
        ListeLiberee = 4

        Modele5 = 5

        ''' <summary>The poultry call with the optional contribution, neither the broiler nor the label one.</summary>
        AppelCotisation_AvecFacultatif = 10
    End Enum

End Namespace
