' Mass cotisation edition worker: extends IEditionMasseUIWorker with a search capped at a maximum
' count and filtered by cotisation type, department, search mode and four breeder flags.
Imports Lordaren.Facturation.Objets
Imports GallaTor.Objets.References
Imports Lordaren.Core.UI
Namespace UIWorkers
    Public Interface IEditionMasseCotisationUIWorker
        Inherits IEditionMasseUIWorker
        Sub RechercherMasse(iMaxElements As Integer, typCotis As TypeCotisation, departement As Departement, mode As ModeRechercheMasse, bElevHcp As Boolean, bElevCpl As Boolean, bElevCpv As Boolean, bElevCplv As Boolean)
    End Interface
End Namespace
