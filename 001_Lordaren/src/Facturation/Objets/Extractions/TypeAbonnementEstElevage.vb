Namespace Facturation.Objets.Extractions
    ''' <summary>Enumère les différentes abonnement Elevage</summary>
    ''' <remarks>Cette énumération devra taire et invisible tant que Facturation n'obéit pas aux règles de la SEPA et des faux prélèvements.\nCf. Belterex.TypeModeRegl</remarks>
    Public Enum TypeAbonnementEstElevage
        ''' <summary>
        ''' Implicit values 0 to 3. NonDefini is the default, so an unset subscription is none of
        ''' Mini, Maxi or Pocket.
        ''' </summary>
        NonDefini
        Mini
        Maxi
        Pocket
    End Enum
End Namespace
