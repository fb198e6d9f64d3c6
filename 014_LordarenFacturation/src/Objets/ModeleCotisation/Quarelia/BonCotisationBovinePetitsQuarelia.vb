' Sets up the bovine fee mailing for small holdings under ServiceElevageQuarelia. The constructor
' supplies the years, codes and identifier to PublipostageBonCotisation. Three overrides then fix
' the letter types used for direct-debit notices, cheque returns and CVO waivers.
Imports Lordaren.Elevage
Imports Lordaren.Facturation.Editions.Publipostages
Imports Lordaren.Facturation.Objets.ModeleCommande
Imports Lordaren.InterServices.Objets

Namespace Objets.ModeleCotisation.Quarelia
    Public NotInheritable Class BonCotisationBovinePetitsQuarelia
        Inherits PublipostageBonCotisation

#Region "Constructor"

        Public Sub New()
            ' Same 2009 to 2010 range and same letters as BonCotisationBovineGrandsQuarelia; only
            ' the product code "FOIP" and the last argument differ.
            MyBase.New(Organisme.GetOrganisme(QuareliaGlobals.ServiceElevageQuarelia), New GallaTor.Objets.References.Annee(2009), New GallaTor.Objets.References.Annee(2010), "BO", "FOIP", "CRA_COT_BOV_PETITS")
        End Sub

#End Region

#Region "Overriden"

        Protected Overrides Function LoadAvisPrelevement(ByVal fact As Objets.Facture) As System.Type
            ' The invoice is not read, so every invoice gets the bovine direct-debit notice type.
            Return GetType(Editions.Publipostages.Quarelia.AvisPrelevementAutoCotisationBovine)
        End Function

        Protected Overrides Function LoadRenvoiCheque(ByVal fact As Objets.Facture) As System.Type
            ' Returns one fixed cheque-return letter type for all invoices.
            Return GetType(Editions.Publipostages.Quarelia.LettreRenvoiChequeQuarelia)
        End Function

        Protected Overrides Function LoadLettreAbandonCvo(fact As Facture) As Type
            ' Returns one fixed CVO waiver letter type. The fact argument is unused.
            Return GetType(Editions.Publipostages.Quarelia.LettreAbandonCvo)
        End Function

#End Region

    End Class

End Namespace
