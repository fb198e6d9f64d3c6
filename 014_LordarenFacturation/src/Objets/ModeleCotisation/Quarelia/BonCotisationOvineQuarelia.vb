' Sets up the sheep and goat fee mailing under ServiceElevageQuarelia. It uses the "OC" code
' instead of "BO", with product code "COOC". The three overrides pick the letter types that follow
' each invoice.
Imports Lordaren.Elevage
Imports Lordaren.Facturation.Editions.Publipostages
Imports Lordaren.Facturation.Objets.ModeleCommande
Imports Lordaren.InterServices.Objets

Namespace Objets.ModeleCotisation.Quarelia
    Public NotInheritable Class BonCotisationOvineQuarelia
        Inherits PublipostageBonCotisation

#Region "Constructor"

        Public Sub New()
            ' The range runs from 2009 to 2999, so this mailing covers every year that the bovine
            ' mailings cover together.
            MyBase.New(Organisme.GetOrganisme(QuareliaGlobals.ServiceElevageQuarelia), New GallaTor.Objets.References.Annee(2009), New GallaTor.Objets.References.Annee(2999), "OC", "COOC", "CRA_COT_OVICAP")
        End Sub

#End Region

#Region "Overriden"

        Protected Overrides Function LoadAvisPrelevement(ByVal fact As Objets.Facture) As System.Type
            ' Uses the OC direct-debit notice type instead of the bovine one. The other two
            ' letters match the bovine mailings, and the invoice is ignored.
            Return GetType(Editions.Publipostages.Quarelia.AvisPrelevementAutoCotisationOC)
        End Function

        Protected Overrides Function LoadRenvoiCheque(ByVal fact As Objets.Facture) As System.Type
            Return GetType(Editions.Publipostages.Quarelia.LettreRenvoiChequeQuarelia)
        End Function

        Protected Overrides Function LoadLettreAbandonCvo(fact As Facture) As Type
            Return GetType(Editions.Publipostages.Quarelia.LettreAbandonCvo)
        End Function

#End Region

    End Class

End Namespace
