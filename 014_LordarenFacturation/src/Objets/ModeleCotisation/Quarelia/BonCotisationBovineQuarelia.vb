' Sets up the bovine fee mailing under ServiceElevageQuarelia from 2011 on. The base class gets
' the years, the "BO" code, the "COBO" product code and an identifier. The three overrides pick
' the letter types for direct-debit notices, cheque returns and CVO waivers.
Imports Lordaren.Elevage
Imports Lordaren.Facturation.Editions.Publipostages
Imports Lordaren.Facturation.Objets.ModeleCommande
Imports Lordaren.InterServices.Objets

Namespace Objets.ModeleCotisation.Quarelia
    Public NotInheritable Class BonCotisationBovineQuarelia
        Inherits PublipostageBonCotisation

#Region "Constructor"

        Public Sub New()
            ' The range starts in 2011, the year after the Grands and Petits mailings end, so none
            ' of the three overlap. From 2015, BonCotisationBovineGdsQuarelia also covers these
            ' years, under another organisme.
            MyBase.New(Organisme.GetOrganisme(QuareliaGlobals.ServiceElevageQuarelia), New GallaTor.Objets.References.Annee(2011), New GallaTor.Objets.References.Annee(2999), "BO", "COBO", "CRA_COT_BOV")
        End Sub

#End Region

#Region "Overriden"

        Protected Overrides Function LoadAvisPrelevement(ByVal fact As Objets.Facture) As System.Type
            ' Every invoice gets this notice type, since fact is not read.
            Return GetType(Editions.Publipostages.Quarelia.AvisPrelevementAutoCotisationBovine)
        End Function

        Protected Overrides Function LoadRenvoiCheque(ByVal fact As Objets.Facture) As System.Type
            ' Same fixed cheque-return letter type as the other ServiceElevageQuarelia mailings.
            Return GetType(Editions.Publipostages.Quarelia.LettreRenvoiChequeQuarelia)
        End Function

        Protected Overrides Function LoadLettreAbandonCvo(fact As Facture) As Type
            ' Returns a fixed CVO waiver letter type for each invoice.
            Return GetType(Editions.Publipostages.Quarelia.LettreAbandonCvo)
        End Function

#End Region

    End Class


End Namespace
