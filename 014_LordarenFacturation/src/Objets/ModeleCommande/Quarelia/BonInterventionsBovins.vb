' Order model whose validation asks the user to confirm an order from a Cheptel that has no active
' production for code "B"; other orders go to the base validation. InternalMajArticleSpecifique
' does nothing, and the edition hooks return AvisPrelevementAutoBovin and RecuBovin for any
' invoice.
Option Explicit On
Option Strict On
Option Infer Off

Imports GallaTor.Extensions.StringExtensions
Imports Lordaren.Facturation.Objets

Namespace Objets.ModeleCommande.Quarelia
	''' <summary>
	''' Représente un enregistrement de la table dbo.BonCommande.
	''' Modèle de commande de type note d'honoraires.
	''' </summary>
	Public NotInheritable Class BonInterventionsBovins
		Inherits ElevageQuareliaBonCommande

		Public Sub New(ByVal bon As BonCommande)
			MyBase.New(bon)
		End Sub

		Protected Overrides Sub InternalMajArticleSpecifique(ByVal cde As Commande)
			'' Rien de spécial à faire
		End Sub

		Public Overrides Function ValidateCommande(ByVal cde As Commande) As Boolean
			If cde Is Nothing Then Throw New ArgumentNullException("cde")

			Dim chep As Elevage.Objets.Belterex.Cheptel = TryCast(cde.Tiers, Elevage.Objets.Belterex.Cheptel)
			' A Tiers that is not a Cheptel skips the question and goes to the base validation.
			If chep IsNot Nothing Then
				Dim msgTitreIncomplete As String = "Commande - Saisie incomplète [ID: {0}]".ToFormatInvariant(cde.IdCommande)

				Dim prodActive As Elevage.Objets.Belterex.PeriodeProduction = chep.GetProductionActive("B")
				' On this path the yes/no answer is the result: Yes returns True without running
				' the base validation, and No returns False.
				If prodActive Is Nothing Then
					'' Demander confirmation à l'utilisateur
					Return GallaTor.UI.Core.UserMessage.MessageQuestion( _
					   GallaTor.UI.Core.MessageQuestionType.YesNo, _
					   msgTitreIncomplete, _
					   "Le cheptel qui passe commande n'est pas actif au niveau de l'espèce bovine " + Environment.NewLine + _
					   "Voulez-vous quand-même facturer ce cheptel ?") = GallaTor.UI.Core.UserMessageResponse.Yes
				End If
			End If

			Return MyBase.ValidateCommande(cde)
		End Function

#Region " Editions "

		Protected Overrides Function LoadAvisPrelevement(ByVal fact As Facture) As System.Type
			Return GetType(Editions.Publipostages.Quarelia.AvisPrelevementAutoBovin)
		End Function

		Protected Overrides Function LoadRecu(ByVal fact As Facture) As System.Type
			Return GetType(Editions.Publipostages.Quarelia.RecuBovin)
		End Function

#End Region

	End Class
End Namespace
