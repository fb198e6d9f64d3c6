' Order model for ElevageQuareliaBonCommande that adds no article logic of its own:
' InternalMajArticleSpecifique is empty, and the two edition hooks return the types
' AvisPrelevementAutoAnalyseFourrage and RecuAnalyseFourrage. The invoice argument is not read, so
' every invoice gets the same edition types.
Option Explicit On
Option Strict On
Option Infer Off

Imports Lordaren.Facturation.Objets

Namespace Objets.ModeleCommande.Quarelia
	Public NotInheritable Class BonAnalysesFourrageQuarelia
		Inherits ElevageQuareliaBonCommande

		Public Sub New(ByVal bon As BonCommande)
			MyBase.New(bon)
		End Sub

		Protected Overrides Sub InternalMajArticleSpecifique(ByVal cde As Commande)
			'' Rien de spécial à faire
		End Sub

#Region " Editions "

		Protected Overrides Function LoadAvisPrelevement(ByVal fact As Facture) As System.Type
			Return GetType(Editions.Publipostages.Quarelia.AvisPrelevementAutoAnalyseFourrage)
		End Function

		Protected Overrides Function LoadRecu(ByVal fact As Facture) As System.Type
			Return GetType(Editions.Publipostages.Quarelia.RecuAnalyseFourrage)
		End Function

#End Region

	End Class
End Namespace
