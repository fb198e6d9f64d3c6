' Synchronisation states of a TitreMuse: not synced, synced, or totals differing.
Namespace Objets
    Public Enum IndicateurSynchroTitreMuse
        NonSynchronise = 0
        SynchroOk = 1
        TotalNonIdentique = 2
    End Enum
End Namespace
