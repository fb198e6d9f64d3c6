' Configures three cotisation mailing variants, bovine, mixed and ovine-caprine, on top of
' PublipostageBonCotisation. Each constructor passes the same organisme, looked up through
' GetOrganisme with ServiceElevageSyroren, and the same 2016 and 2999 year pair. Each also passes
' its own set of three code strings. Each class overrides four Load methods that return the
' edition type for a document. Only LoadAvisPrelevement differs between the classes; the other
' three return the same types in all of them.
Namespace Facturation.Objets.ModeleCotisation.GaldeNia
	Public NotInheritable Class BonCotisationBovineGaldeNia : Inherits PublipostageBonCotisation
#Region "Constructeurs"
		Public Sub New()
			' The organisme lookup runs on every construction. The three string arguments are the
			' only per-class values, so a new variant needs its own triple while keeping the
			' shared organisme and years in step with the other classes.
			MyBase.New(Lordaren.InterServices.Objets.Organisme.GetOrganisme(Lordaren.Elevage.GaldeNiaGlobals.ServiceElevageSyroren), New GallaTor.Objets.References.Annee(2016), New GallaTor.Objets.References.Annee(2999), "BO", "COBO", "SYROREN_COT_BOV")
		End Sub
#End Region
		''' <summary>
		''' The fact argument is not read, so the edition type is fixed per class and does not vary
		''' by invoice. A Type is returned, not an instance, so no edition object is created here.
		''' </summary>
		Protected Overrides Function LoadAvisPrelevement(ByVal fact As Facture) As System.Type
			Return GetType(Editions.Publipostages.GaldeNia.AvisPrelevementAutoCotisationBovine)
		End Function
		''' <summary>
		''' All three classes use this type, so changing LettreRenvoiChequeGaldeNia affects bovine,
		''' mixed and ovine mailings alike.
		''' </summary>
		Protected Overrides Function LoadRenvoiCheque(ByVal fact As Facture) As System.Type
			Return GetType(Editions.Publipostages.GaldeNia.LettreRenvoiChequeGaldeNia)
		End Function
		Protected Overrides Function LoadLettreAbandonCvo(ByVal fact As Facture) As System.Type
			Return GetType(Editions.Publipostages.GaldeNia.LettreAbandonCvo)
		End Function
		Protected Overrides Function LoadDetailTitre(ByVal fact As Facture) As System.Type
			Return GetType(Editions.Publipostages.GaldeNia.DetailTitre)
		End Function
	End Class
	Public NotInheritable Class BonCotisationMixteGaldeNia : Inherits PublipostageBonCotisation
#Region "Constructeurs"
		Public Sub New()
			MyBase.New(Lordaren.InterServices.Objets.Organisme.GetOrganisme(Lordaren.Elevage.GaldeNiaGlobals.ServiceElevageSyroren), New GallaTor.Objets.References.Annee(2016), New GallaTor.Objets.References.Annee(2999), "MI", "COMI", "SYROREN_COT_MIXTE")
		End Sub
#End Region
		''' <summary>
		''' The mixed variant differs from the bovine one only here and in its constructor codes.
		''' </summary>
		Protected Overrides Function LoadAvisPrelevement(ByVal fact As Facture) As System.Type
			Return GetType(Editions.Publipostages.GaldeNia.AvisPrelevementAutoCotisationMixte)
		End Function
		Protected Overrides Function LoadRenvoiCheque(ByVal fact As Facture) As System.Type
			Return GetType(Editions.Publipostages.GaldeNia.LettreRenvoiChequeGaldeNia)
		End Function
		Protected Overrides Function LoadLettreAbandonCvo(ByVal fact As Facture) As System.Type
			Return GetType(Editions.Publipostages.GaldeNia.LettreAbandonCvo)
		End Function
		Protected Overrides Function LoadDetailTitre(ByVal fact As Facture) As System.Type
			Return GetType(Editions.Publipostages.GaldeNia.DetailTitre)
		End Function
	End Class
	Public NotInheritable Class BonCotisationOvineGaldeNia : Inherits PublipostageBonCotisation
#Region "Constructeurs"
		Public Sub New()
			MyBase.New(Lordaren.InterServices.Objets.Organisme.GetOrganisme(Lordaren.Elevage.GaldeNiaGlobals.ServiceElevageSyroren), New GallaTor.Objets.References.Annee(2016), New GallaTor.Objets.References.Annee(2999), "OC", "COOC", "SYROREN_COT_OVICAP")
		End Sub
#End Region
		Protected Overrides Function LoadAvisPrelevement(ByVal fact As Facture) As System.Type
			' Ovine-caprine mailings use their own AvisPrelevementAutoCotisationOC type; as in the
			' other classes, fact is ignored.
			Return GetType(Editions.Publipostages.GaldeNia.AvisPrelevementAutoCotisationOC)
		End Function
		Protected Overrides Function LoadRenvoiCheque(ByVal fact As Facture) As System.Type
			Return GetType(Editions.Publipostages.GaldeNia.LettreRenvoiChequeGaldeNia)
		End Function
		Protected Overrides Function LoadLettreAbandonCvo(ByVal fact As Facture) As System.Type
			Return GetType(Editions.Publipostages.GaldeNia.LettreAbandonCvo)
		End Function
		Protected Overrides Function LoadDetailTitre(ByVal fact As Facture) As System.Type
			Return GetType(Editions.Publipostages.GaldeNia.DetailTitre)
		End Function
	End Class
End Namespace
