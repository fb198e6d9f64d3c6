Namespace Objets
    ''' <summary>
    ''' Etat d'une facture
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EtatFacture
        ''' <summary>
        ''' Values are explicit, so reordering members keeps each state's number.
        ''' </summary>
        NonDefini = 0
        Attente = 1
        Paye = 2
        Impaye = 3
        Annule = 4
        TransfertDette = 5
        Transmis = 6
        Gratuit = 7
        ' Partly paid, due dates not passed (waiting for the rest), or past the limit (unpaid).
        PartiellementPaye = Attente
        PartiellementPayeHorsLimite = Impaye
    End Enum
End Namespace
