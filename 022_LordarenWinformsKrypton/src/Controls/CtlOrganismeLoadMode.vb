Namespace Controls
''' <summary>
''' Determines What Organismes are being displayed by a Control
''' </summary>
Public Enum CtlOrganismeLoadMode
  ''' <summary>
  ''' NonDefini is implicitly 0, the unset default; the other values follow declaration order.
  ''' </summary>
  NonDefini
  ToutOrganisme
  ToutOrganismeSaufExterne
  UtiliserContexteSecurite
  SelonComptabilite
End Enum
End Namespace
