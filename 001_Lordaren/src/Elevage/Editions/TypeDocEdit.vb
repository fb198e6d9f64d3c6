Namespace Elevage.Editions
    ''' <summary> Enumération permettant d'identifier l'objet </summary>
    ''' <remarks>Cette énumération devra impérativement être remaniée si elle doit servir de base pour un modèle unifié valable pour tous les app. de la suite GEA.</remarks>
    Public Enum TypeDocEdit
        ''' <summary>
        ''' Grouped by tens per species: 1–9 cattle, 10–19 ovine-caprine, 20–29 pigs, 41 performance
        ''' recording, 90–91 herd and miscellaneous. NonDefini = 0 is the unset default.
        ''' </summary>
        NonDefini = 0

        ' Bovin
        BonCommandeBovin = 1
        FacturationBovin = 2
        DiversBovin = 9

        ' Caprin - ovin
        BonCommandeOvinCaprin = 10
        FacturationOvinCaprin = 11

        ' Porcin
        BonCommandePorcin = 20
        FacturationPorcins = 21
        BonCommandeFabriquantPorcin = 22
        DiversPorcin = 29

        FacturationControlePerf = 41

        ' Gestion du cheptel
        GestionCheptel = 90

        ' Divers
        FacturationDivers = 91

    End Enum
End Namespace
