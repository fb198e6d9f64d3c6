' Actions on a debt-transfer bordereau: show cotisations or print an abandonment letter.
Namespace UI
    Public Enum BordereauTransDetteAtmAction
        NonDefini = 0
        ShowDetailCotisations = 1
        ShowPrintLettreAbandonCvo = 2
    End Enum
End Namespace
