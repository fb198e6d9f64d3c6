Namespace Elevage.Objets.OpCom
    ''' <summary>Enumération identifiant le statut d'un fichier/lot d'op. com. à insérer.</summary>
    Public Enum StatutFichierOpCom
        ''' <summary>
        ''' Implicit values 0 to 3, so a default-initialised status reads NonTraite. Adding members
        ''' anywhere but the end renumbers the ones after.
        ''' </summary>
        NonTraite
        Traite
        EnCours
        EnErreur
    End Enum
End Namespace
