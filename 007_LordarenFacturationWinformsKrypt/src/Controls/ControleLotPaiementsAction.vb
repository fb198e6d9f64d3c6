' Two action codes numbered implicitly: NonDefini is 0 and ShowDetailLotPaiement is 1.
Namespace Controls
Public Enum ControleLotPaiementsAction
    NonDefini
    ShowDetailLotPaiement
End Enum
End Namespace
