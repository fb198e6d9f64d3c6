' Sets up the DalteRio bovine contribution form. The organisme comes from the ServiceElevage67
' key, and the base constructor receives the years 2004 and 2008 plus fixed codes. The overrides
' pick the bovine direct-debit notice and the cheque return letter.
Imports Lordaren.Facturation.Objets
Imports Lordaren.InterServices.Objets
Imports Lordaren.Elevage
Imports GallaTor.Objets.References

Namespace Objets.ModeleCotisation.DalteRio

    Public NotInheritable Class BonCotisationBovineDalteRio
        Inherits PublipostageBonCotisation

        Public Sub New()
            MyBase.New(Organisme.GetOrganisme(DalteRioGlobals.ServiceElevage67), New Annee(2004), New Annee(2008), "BO", "IPG", "CAB_COT_BOV")
        End Sub

        Protected Overrides Function LoadAvisPrelevement(fact As Facture) As Type
            Return GetType(Editions.Publipostages.DalteRio.AvisPrelevementAutoBovin)
        End Function

        Protected Overrides Function LoadRenvoiCheque(fact As Facture) As Type
            Return GetType(Editions.Publipostages.DalteRio.LettreRenvoiCheque)
        End Function

    End Class

End Namespace
