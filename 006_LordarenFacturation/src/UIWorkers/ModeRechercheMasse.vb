' Filters for mass searches: all, invoices, direct debits, with or without title.
Namespace UIWorkers
    Public Enum ModeRechercheMasse
        NonDefini
        Tous
        Facture
        Prelevement
        FactureAndPrelTitre
        PrelTitre
        PrelSansTitre
    End Enum
End Namespace
