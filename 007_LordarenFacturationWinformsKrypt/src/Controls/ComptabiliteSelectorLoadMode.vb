' Named load modes with NonDefini as the zero default; the rest number on implicitly, so
' TouteComptabilite is 1 and UtiliserContexteSecuriteAvecQualiac is 8.
Namespace Controls
Public Enum ComptabiliteSelectorLoadMode
    NonDefini = 0
    TouteComptabilite
    UtiliserContexteSecurite
    TouteComptabiliteAvecMuse
    UtiliserContexteSecuriteAvecMuse

    TouteComptabiliteQuareliaAvecMuse
    UtiliserContexteSecuriteQuareliaAvecMuse

    TouteComptabiliteAvecQualiac
    UtiliserContexteSecuriteAvecQualiac
End Enum
End Namespace
