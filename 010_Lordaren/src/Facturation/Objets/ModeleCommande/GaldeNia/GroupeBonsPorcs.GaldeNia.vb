' Declares a group that loads its forms from an XML resource and wraps them, and an order form
' that uses the pig debit-notice and receipt editions without adjusting any order line itself.
Imports Lordaren.Facturation.Editions.Publipostages
Imports Lordaren.Facturation.Editions.Publipostages.GaldeNia
Imports Lordaren.Facturation.Objets


Namespace Facturation.Objets.ModeleCommande.GaldeNia

	''' <summary>
	''' Builds pig technical-support forms from the embedded AppuiTechPorcsGaldeNia.xml.
	''' </summary>
	Public NotInheritable Class GrpBonAppuiTechPorcsGaldeNia
		Inherits BaseGroupeBons

		Public Sub New()
			MyBase.New(Reflection.Assembly.GetExecutingAssembly(), "AppuiTechPorcsGaldeNia.xml")

		End Sub

		Protected Overrides Function TransformBonMoreSpecific(bon As BonCommande) As BonCommande
			Return New BonAppuiTechPorcsGaldeNia(bon)

		End Function

	End Class


	Public NotInheritable Class BonPlanningPorcherieGaldeNia
        Inherits ElevageGaldeNiaBonCommande

        Public Sub New(bon As BonCommande)
            MyBase.New(bon)

        End Sub

		''' <summary>
		''' Overrides the line adjustment with no action, so unlike the identification forms no
		''' carriage or fee line is set here.
		''' </summary>
		Protected Overrides Sub InternalMajArticleSpecifique(cde As Commande)

		End Sub

		Protected Overrides Function LoadAvisPrelevement(fact As Facture) As Type
			Return GetType(AvisPrelevementAutoPorcins)
		End Function

		Protected Overrides Function LoadRecu(fact As Facture) As Type
			Return GetType(RecuPorcins)
		End Function
	End Class

End Namespace
