' Friend enum, visible only inside this assembly, with modes 1 to 4 and NonDefini as zero.
Namespace Forms.CompteTiers
Friend Enum AdhPrelGroupMode
    NonDefini = 0
    Creation = 1
    CreationSurModele = 2
    ModificationGroupe = 3
    ClotureGroupe = 4
End Enum
End Namespace
