Namespace MajIC
   Public Enum ModeEffacement
      ''' <summary>
      ''' NonDefini is 0 and is the value a field holds before assignment.
      ''' </summary>
      NonDefini
      PasEffacement
      EffacementTotal
      EffacementParSql
      ' Names the callers use for the same values.
      Inconnu = NonDefini
      Aucun = PasEffacement
      Total = EffacementTotal
      SelonInstructionSql = EffacementParSql
   End Enum
End Namespace
