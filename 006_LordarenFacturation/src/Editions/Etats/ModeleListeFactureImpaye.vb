Namespace Editions.Etats
    ''' <summary>
    ''' Modèle de la liste des factures impayées triées par tiers
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ModeleListeFactureImpaye
        ''' <summary>
        ''' Values are implicit, from 0; NonDefini is the default of an unset variable.
        ''' </summary>
        NonDefini
        Standard
        BloquePasseportIpg
    End Enum
End Namespace
