Namespace Editions.Etats
    ''' <summary>
    ''' Enumération des ordres de tri pour les états en liste de factures
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum TriListe
        ''' <summary>
        ''' Values are implicit, from 0; NonDefini is the default of an unset variable.
        ''' </summary>
        NonDefini
        NumTiers
        NumPieceComptable
    End Enum
End Namespace
