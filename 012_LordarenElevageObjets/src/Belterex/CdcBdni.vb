' Three values for CdcBdni, numbered 0 to 2; NonDefini is explicitly 0, which is the default
' value.
Namespace Belterex
   Public Enum CdcBdni
      NonDefini = 0
      LLBdni
      LdetLL
   End Enum
End Namespace
