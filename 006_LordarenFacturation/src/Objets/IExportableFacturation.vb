' Internal contract for a lot of invoices exported for billing, built on ITotauxCvo totals. A lot
' exposes its base type, accounting, fiscal year, organism, labels and invoices. BuildEchantillon
' builds a sample of a given size, and the lot exposes that sample and its remainder as lots of
' the same contract.
Imports Lordaren.InterServices.Objets
Imports GallaTor.Objets.References
Namespace Objets
    Friend Interface IExportableFacturation
        Inherits ITotauxCvo
        ReadOnly Property TypeBaseLot As TypeLotExportFacturation
        ReadOnly Property ComptabiliteLot As Comptabilite
        ReadOnly Property AnneeComptable As Annee
        ReadOnly Property TypeFactureLot As String
        ReadOnly Property LibelleTypeLot As String
        ReadOnly Property FacturesLot As FactureCollection
        ReadOnly Property DateLotMuse As Date
        ReadOnly Property LibelleCompletLot As String
        ReadOnly Property Titre As String
        Function GivePrefixeBellemexLot() As String
        ReadOnly Property OrganismeLot As Organisme
        ReadOnly Property Echantillon As IExportableFacturation
        ReadOnly Property ResteEchantillon As IExportableFacturation
        ReadOnly Property NombreEchantillon As Integer
        ReadOnly Property HasEchantillon As Boolean
        Sub BuildEchantillon(nbEchantillon As Integer)
    End Interface
End Namespace
