' UI worker contract for automatic direct-debit enrolment documents. Publipostage is loaded as an
' enrolment or amendment merge for a year and organism, filled through the AjouterElement
' overloads with Tiers or AdhesionPrelAuto, printed with Print and cleared with ResetPublipostage.
' The Has methods report per organism whether each document is available.
Imports Lordaren.Facturation.Objets
Imports GallaTor.Objets.References
Imports Lordaren.InterServices.Objets
Imports GallaTor.Objets.Editions
Namespace UIWorkers
    Public Interface IAdhesionPrelevementAutomatiqueUIWorker
        ReadOnly Property Publipostage As IBasePublipostage
        Sub LoadPublipostageAdhesionPrelAuto(ti As Tiers, an As Annee, orga As Organisme)
        Sub LoadPublipostageAvenantPrelAuto(adhPrel As AdhesionPrelAuto, an As Annee, orga As Organisme)
        Sub ResetPublipostage()
        Sub AjouterElement(ti As Tiers)
        Sub AjouterElement(adhPrel As AdhesionPrelAuto)
        Sub Print()
        Function HasAdhesionPrelAuto(orga As Organisme) As Boolean
        Function HasAvenantPrelAuto(orga As Organisme) As Boolean
    End Interface
End Namespace
