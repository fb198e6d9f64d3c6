Namespace Controls
''' <summary>
''' Determines How a Detenteur must be displayed nin a Combo or any component
''' </summary>
Public Enum CtlDetenteurDisplayMode
  ''' <summary>
  ''' Zero is the default of an unset field, so NonDefini stands for no mode chosen.
  ''' </summary>
  NonDefini = 0
  Complet = 1
  NumeroSeul = 2
  NumeroDate = 3
  NumeroNom = 4
  NumeroNomDate = 5
  NomSeul = 6
  NomDate = 7
End Enum
End Namespace
