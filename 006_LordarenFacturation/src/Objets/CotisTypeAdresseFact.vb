Namespace Objets
    ''' <summary>
    ''' Type d'adresse de facturation des cotisations
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum CotisTypeAdresseFact
        ''' <summary>
        ''' Detenteur = 0, so an unset address type means the holder's address.
        ''' </summary>
        Detenteur = 0
        Courrier = 1
    End Enum
End Namespace
