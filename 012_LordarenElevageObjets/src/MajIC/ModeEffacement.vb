Namespace MajIC
   Public Enum ModeEffacement
      ''' <summary>
      ''' NonDefini is 0 and is the value a field holds before assignment.
      ''' </summary>
      NonDefini
      PasEffacement
      EffacementTotal
      EffacementParSql
   End Enum
End Namespace
