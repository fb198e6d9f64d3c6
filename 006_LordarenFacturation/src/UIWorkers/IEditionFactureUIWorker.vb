' UI worker contract for invoice editions: it loads an anomaly-letter or title-detail publipostage
' for an invoice and year, adds invoices as elements, prints, and resets.
Imports Lordaren.Facturation.Objets
Imports GallaTor.Objets.References
Imports Lordaren.Core.UI
Imports GallaTor.Objets.Editions
Namespace UIWorkers
    Public Interface IEditionFactureUIWorker
        ReadOnly Property Publipostage As IBasePublipostage
        Sub LoadPublipostageLettreAnomalie(fact As Facture, an As Annee)
        Sub LoadPublipostageDetailTitre(fact As Facture, an As Annee)
        Sub ResetPublipostage()
        Sub AjouterElement(fact As Facture)
        Sub Print()
    End Interface
End Namespace
