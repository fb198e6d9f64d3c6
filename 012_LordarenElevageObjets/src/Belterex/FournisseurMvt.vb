' Movement supplier codes, numbered implicitly from NonDefini 0 up to Pfo 9.
Namespace Belterex
    Public Enum FournisseurMvt
        NonDefini
        Ipg
        LZ
        CL
        Internet
        Dsv
        Cia
        Bdn
        Min
        Pfo
    End Enum
End Namespace
