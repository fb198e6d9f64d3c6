' Displayed-information kinds, numbered 0 to 3; NonDefini is the default value.
Namespace MajIC
   Public Enum TypeInfoAffiche
      NonDefini
      DateMajOk
      TempsExecution
      NombreEnregristrement
   End Enum
End Namespace
