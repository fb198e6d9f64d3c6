Namespace Objets
    ''' <summary>
    ''' Action de transfert ATM
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ActionTransfertAtm
        ''' <summary>
        ''' NonDefini = 0 is the default, distinct from both real transfer actions.
        ''' </summary>
        NonDefini = 0
        TranfererAtm = 1
        OterTransfertAtm = 2
    End Enum
End Namespace
