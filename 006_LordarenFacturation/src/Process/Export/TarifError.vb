' Tariff check outcomes during export: price missing or differing in Bellemex or Muse, or no
' external code.
Imports Lordaren.Facturation.Objets
Namespace Process.Export
    Friend Enum TarifError
        NonDefini = 0
        BellemexNotFound = 1
        BellemexDiff = 2
        MuseNotFound = 3
        MuseDiff = 4
        NoCodeExterne = 5
    End Enum
End Namespace
