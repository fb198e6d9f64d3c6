' Order model whose article update keeps each FORFAIT article in step with group 2: the flat
' charge counts once when the group-2 quantities sum to anything but zero, and zero otherwise.
' Editions are AvisPrelevementAutoControleCroissanceOvins and RecuControleCroissanceOvins for any
' invoice.
Option Explicit On
Option Strict On
Option Infer Off

Imports Lordaren.Facturation.Objets

Namespace Objets.ModeleCommande.Quarelia
	Public NotInheritable Class BonControleCroissanceOvinsQuarelia
		Inherits ElevageQuareliaBonCommande


		Public Sub New(ByVal bon As BonCommande)
			MyBase.New(bon)
		End Sub

		Protected Overrides Sub InternalMajArticleSpecifique(ByVal cde As Commande)
			If cde Is Nothing Then Throw New ArgumentNullException("cde")

			Dim nbElevages As Decimal = 0
			For Each xArt As CdeArticle In cde.Articles
				If xArt.RangGroupe = 2 Then
					nbElevages += xArt.NombreElement
				End If
			Next

			' Group-2 quantities 4 and 0 sum to 4, so each FORFAIT article is set to 1; all zeros
			' set it to 0. Totals are recomputed and an article update raised once per FORFAIT
			' article.
			For Each xArt As CdeArticle In cde.Articles
				If xArt.TarifArticle.CodeReference = "FORFAIT" Then
					xArt.NombreElement = If(nbElevages = 0, 0, 1)
					cde.RecalculTotaux()
					Me.OnRequireArticleMaj(New CdeArticleEventArgs(xArt))
				End If
			Next
		End Sub

#Region " Editions "

		Protected Overrides Function LoadAvisPrelevement(ByVal fact As Facture) As System.Type
			Return GetType(Editions.Publipostages.Quarelia.AvisPrelevementAutoControleCroissanceOvins)
		End Function

		Protected Overrides Function LoadRecu(ByVal fact As Facture) As System.Type
			Return GetType(Editions.Publipostages.Quarelia.RecuControleCroissanceOvins)
		End Function

#End Region

	End Class
End Namespace
