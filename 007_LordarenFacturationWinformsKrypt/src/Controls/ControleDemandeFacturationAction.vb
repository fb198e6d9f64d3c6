' Action codes numbered implicitly, so NonDefini is 0 and ShowPrintAvisPrelevement is 4, and
' reordering members changes their values.
Namespace Controls
Public Enum ControleDemandeFacturationAction
    NonDefini
    ShowDetailFactures
    ShowPrintFactures
    ShowDetailTitres
    ShowPrintAvisPrelevement
End Enum
End Namespace
