' Defines integer codes for manifestation panel models, with NonDefini as zero and one member per
' value from 1 to 11, each name pairing a breed or general label with a suffix.
Namespace Editions.GroupeDocuments.ManifElevage
    ''' <summary>
    ''' Enumération non utilisée mais présenté à titre historique
    ''' </summary>
    ''' <remarks></remarks>
    Enum ModelePanneauManifestation
        NonDefini = 0
        PanneauxRaciaux67 = 1
        PanneauxCharolaise68 = 2
        PanneauxJersiaise68 = 3
        PanneauxMontbeliarde68 = 4
        PanneauxPrimHolstein68 = 5
        PanneauxSalers68 = 6
        PanneauxSimmental68 = 7
        PanneauxVosgienne68 = 8
        PanneauxLimousine68 = 9
        PanneauxNormande68 = 10
        PanneauxJersiaiseQuarelia = 11
    End Enum
End Namespace
