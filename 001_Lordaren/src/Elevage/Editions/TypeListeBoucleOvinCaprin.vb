Namespace Elevage.Editions
    ''' <summary> Enumération permettant de définir le format d'affichage de la bouche pour les Ovins Caprins </summary>
    ''' <remarks>Cette énumération devra impérativement être remaniée si elle doit servir de base pour un modèle unifié valable pour tous les app. de la suite GEA.</remarks>
    Public Enum TypeListeBoucleOvinCaprin
        ''' <summary>
        ''' NonDefini = 0 is what an unset variable holds, so code reading this must handle the case
        ''' where no format was chosen.
        ''' </summary>
        NonDefini = 0
        NumComplet = 1
        NumOrdre = 2

    End Enum
End Namespace
