Namespace MajIC
   Public Enum ModeRechargement

      ''' <summary>
      ''' NonDefini is 0. Transactionnel is 1 and ParLotNonTransactionnel is 2.
      ''' </summary>
      NonDefini

      ''' <summary>
      ''' S'il y a une erreur,
      ''' rien n'est rechargé.
      ''' </summary>
      Transactionnel

      ParLotNonTransactionnel

   End Enum
End Namespace
