' Actions offered on an ATM bordereau: detail, titles or summary view.
Namespace UI
    Public Enum BordereauAtmAction
        NonDefini = 0
        ShowDetailBordereau = 1
        ShowDetailTitres = 2
        ShowBilan = 3
    End Enum
End Namespace
