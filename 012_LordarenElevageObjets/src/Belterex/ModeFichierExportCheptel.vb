' Export file modes: NonDefini is 0, which is the default value, and BaseCA67 is 1.
Namespace Belterex
    Public Enum ModeFichierExportCheptel
        NonDefini
        BaseCA67
    End Enum
End Namespace
