' Action codes with fixed explicit values, from NonDefini at 0 to Close at 2.
Namespace Controls
Public Enum ControleLotCdeAction
    NonDefini = 0
    ShowCommandes = 1
    Close = 2
End Enum
End Namespace
