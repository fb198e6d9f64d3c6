Imports GallaTor.Objets.References

Namespace Elevage.Editions
    ''' <summary>
    ''' Définit le contrat que l'éditions de masse doit respecter.
    ''' </summary>
    Public Interface IEditionMasseElevage
        ''' <summary>
        ''' The four adherent flags come in the same order as in IEditionMasseCotisationElevage.
        ''' This search has no contribution type or search mode.
        ''' </summary>
        Sub RechercheEditMasse(ByVal maxRecords As Integer, ByVal dept As Departement, _
            ByVal estAdherantHcp As Boolean, ByVal estAdherantCpl As Boolean, _
            ByVal estAdherantCpv As Boolean, ByVal estAdherantCplv As Boolean)

    End Interface
End Namespace
