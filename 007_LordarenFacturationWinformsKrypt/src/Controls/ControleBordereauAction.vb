' Action codes with explicit values 0 to 2, where NonDefini is the zero default.
Namespace Controls
Public Enum ControleBordereauAction
    NonDefini = 0
    ShowDetail = 1
    ShowDetailTitres = 2
End Enum
End Namespace
