' Sets up the bovine fee mailing for large holdings. The base class gets the organisme, the years,
' the "BO" code, the "IPG" product code and a final identifier. Three overrides then choose the
' letter types for direct-debit notices, cheque returns and CVO waivers.
Imports Lordaren.Elevage
Imports Lordaren.Facturation.Editions.Publipostages
Imports Lordaren.Facturation.Objets.ModeleCommande
Imports Lordaren.InterServices.Objets

Namespace Objets.ModeleCotisation.Quarelia
    Public NotInheritable Class BonCotisationBovineGrandsQuarelia
        Inherits PublipostageBonCotisation

#Region "Constructor"

        Public Sub New()
            ' Covers only 2009 and 2010; from 2011 BonCotisationBovineQuarelia carries the bovine
            ' fee. Only the product code and the last argument set this apart from the Petits
            ' mailing.
            MyBase.New(Organisme.GetOrganisme(QuareliaGlobals.ServiceElevageQuarelia), New GallaTor.Objets.References.Annee(2009), New GallaTor.Objets.References.Annee(2010), "BO", "IPG", "CRA_COT_BOV_GRAND")
        End Sub

#End Region

#Region "Overriden"

        ''' <summary>
        ''' Ignores the invoice, so every invoice gets the bovine direct-debit notice type.
        ''' BonCotisationBovineQuarelia returns the same type.
        ''' </summary>
        Protected Overrides Function LoadAvisPrelevement(ByVal fact As Objets.Facture) As System.Type
            Return GetType(Editions.Publipostages.Quarelia.AvisPrelevementAutoCotisationBovine)
        End Function

        ''' <summary>
        ''' Returns the same cheque-return type whatever the invoice.
        ''' </summary>
        Protected Overrides Function LoadRenvoiCheque(ByVal fact As Objets.Facture) As System.Type
            Return GetType(Editions.Publipostages.Quarelia.LettreRenvoiChequeQuarelia)
        End Function

        ''' <summary>
        ''' Returns the CVO waiver letter type. The invoice is not used.
        ''' </summary>
        Protected Overrides Function LoadLettreAbandonCvo(fact As Facture) As Type
            Return GetType(Editions.Publipostages.Quarelia.LettreAbandonCvo)
        End Function

#End Region

    End Class

End Namespace
