' Defines the sheep and goat contribution form for the organisme looked up under
' FenbeLorGlobals.ServiceElevageCara. It chooses its direct debit notice, cheque return letter and
' CVO waiver letter templates.
Namespace Objets.ModeleCotisation.FenbeLor

    Public NotInheritable Class BonCotisationOvineFenbeLor
        Inherits PublipostageBonCotisation


        Public Sub New()
            ' The two Annee values (2009 and 2999) and the codes OC, COOC and CARA_COT_OVICAP are
            ' passed to PublipostageBonCotisation as they are. The organisme is looked up again
            ' each time a form is created.
            MyBase.New(InterServices.Objets.Organisme.GetOrganisme(Elevage.FenbeLorGlobals.ServiceElevageCara), New GallaTor.Objets.References.Annee(2009), New GallaTor.Objets.References.Annee(2999), "OC", "COOC", "CARA_COT_OVICAP")
        End Sub


        Protected Overrides Function LoadAvisPrelevement(ByVal fact As Facture) As Type
            Return GetType(Editions.Publipostages.FenbeLor.AvisPrelevementAutoCotisationOC)
        End Function

        Protected Overrides Function LoadRenvoiCheque(ByVal fact As Facture) As Type
            Return GetType(Editions.Publipostages.FenbeLor.LettreRenvoiChequeFenbeLor)
        End Function

        Protected Overrides Function LoadLettreAbandonCvo(ByVal fact As Facture) As Type
            Return GetType(Editions.Publipostages.FenbeLor.LettreAbandonCvo)
        End Function

    End Class

End Namespace
