' Defines the bovine contribution form for the organisme looked up under
' FenbeLorGlobals.ServiceElevageCara. It chooses its direct debit notice, cheque return letter and
' CVO waiver letter templates.
Namespace Objets.ModeleCotisation.FenbeLor

    Public NotInheritable Class BonCotisationBovineFenbeLor
        Inherits PublipostageBonCotisation


        Public Sub New()
            ' The two Annee values (2011 and 2999) and the codes BO, COBO and CARA_COT_BOV are
            ' passed to PublipostageBonCotisation as they are. The organisme is looked up again
            ' each time a form is created.
            MyBase.New(InterServices.Objets.Organisme.GetOrganisme(Elevage.FenbeLorGlobals.ServiceElevageCara), New GallaTor.Objets.References.Annee(2011), New GallaTor.Objets.References.Annee(2999), "BO", "COBO", "CARA_COT_BOV")
        End Sub


        Protected Overrides Function LoadAvisPrelevement(ByVal fact As Facture) As Type
            Return GetType(Editions.Publipostages.FenbeLor.AvisPrelevementAutoCotisationBovine)
        End Function

        Protected Overrides Function LoadRenvoiCheque(ByVal fact As Facture) As Type
            Return GetType(Editions.Publipostages.FenbeLor.LettreRenvoiChequeFenbeLor)
        End Function

        Protected Overrides Function LoadLettreAbandonCvo(ByVal fact As Facture) As Type
            Return GetType(Editions.Publipostages.FenbeLor.LettreAbandonCvo)
        End Function

    End Class

End Namespace
