' Declares two modes with the fixed integer values one and two.
Namespace Facturation.Winforms.Krypton.Forms.CompteTiers
''' <summary>
''' No member is zero, so an unset value matches no mode.
''' </summary>
Public Enum ModeSuiviImpayeTiers
    ControleLaitier = 1
    IpgFlagPasseport = 2
End Enum
End Namespace
