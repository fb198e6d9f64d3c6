' Selects between two modes, Bordereaux (1) or Factures (2), with NonDefini as the zero default.
Namespace Forms.Compta
Public Enum ModeConstitutionBordAtm
    NonDefini = 0
    Bordereaux = 1
    Factures = 2
End Enum
End Namespace
