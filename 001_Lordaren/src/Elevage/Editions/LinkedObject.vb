Namespace Elevage.Editions
    ''' <summary> Enumération permettant d'identifier l'objet </summary>
    ''' <remarks>Cette énumération devra impérativement être remaniée si elle doit servir de base pour un modèle unifié valable pour tous les app. de la suite GEA.</remarks>
    Public Enum LinkedObject
        ''' <summary>
        ''' Values are explicit. NoLink = 0 is the default of an unset variable.
        ''' </summary>
        NoLink = 0

        Facture = 1

        ''' <summary>A herd: the document's recipient code is the herd number.</summary>
        Cheptel = 2

        ' utilisé également par les éditions mais défini dans la classe TypeCommande de Facturation.Process
        Commande = 3

    End Enum

End Namespace
