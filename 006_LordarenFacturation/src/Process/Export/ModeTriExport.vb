Namespace Process.Export
    ''' <summary>
    ''' Order of the tiers written by an export: as read from the accounting, or by tiers code.
    ''' </summary>
    Public Enum ModeTriExport
        Aucun = 0
        ParNumeroTiers = 1
    End Enum
End Namespace
