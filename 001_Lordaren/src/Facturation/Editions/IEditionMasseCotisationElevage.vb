' Contract for a mass cotisation edition search. The implementer runs the search from a maximum
' record count, a cotisation type, a département, a search mode and four membership flags.
Imports GallaTor.Objets.References
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.UIWorkers

Namespace Facturation.Editions

    Public Interface IEditionMasseCotisationElevage
        Sub RechercheEditMasse(ByVal maxRecords As Integer, ByVal typeCotis As TypeCotisation, ByVal dept As Departement, _
            ByVal mode As ModeRechercheMasse, _
            ByVal estAdherantHcp As Boolean, ByVal estAdherantCpl As Boolean, _
            ByVal estAdherantCpv As Boolean, ByVal estAdherantCplv As Boolean)

    End Interface

End Namespace
