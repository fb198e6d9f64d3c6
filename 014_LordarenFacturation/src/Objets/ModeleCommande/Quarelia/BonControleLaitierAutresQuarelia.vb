' Order model that checks one extra rule before the base validation: the order must carry a
' SecteurCL. InternalMajArticleSpecifique does nothing, and the edition hooks return
' AvisPrelevementAutoControleLaitier and RecuControleLaitier whatever the invoice.
Option Explicit On
Option Strict On
Option Infer Off

Imports GallaTor.Extensions.StringExtensions
Imports Lordaren.Facturation.Objets

Namespace Objets.ModeleCommande.Quarelia
	''' <summary>
	''' Représente un enregistrement de la table dbo.BonCommande.
	''' Modèle de commande de type note d'honoraires, commande manuelle.
	''' </summary>
	Public NotInheritable Class BonControleLaitierAutresQuarelia
		Inherits ElevageQuareliaBonCommande

		Public Sub New(ByVal bon As BonCommande)
			MyBase.New(bon)
		End Sub

		Protected Overrides Sub InternalMajArticleSpecifique(ByVal cde As Commande)
			'' Rien de spécial à faire
		End Sub

		Public Overrides Function ValidateCommande(ByVal cde As Commande) As Boolean
			If cde Is Nothing Then Throw New ArgumentNullException("cde")

			Dim msgTitreIncomplete As String = "Commande - Saisie incomplète [ID: {0}]".ToFormatInvariant(cde.IdCommande)

			' Unlike BonControleLaitierQuarelia and BonControleLaitierChevreQuarelia, this check
			' has no year condition. It runs before the base validation, which is not reached when
			' it fails.
			If String.IsNullOrEmpty(cde.SecteurCL) Then
				GallaTor.UI.Core.UserMessage.MessageWarning(msgTitreIncomplete, "Le secteur CL est obligatoire pour une prestation Contrôle Laitier.")
				Return False
			End If

			Return MyBase.ValidateCommande(cde)
		End Function

#Region " Editions "

		Protected Overrides Function LoadAvisPrelevement(ByVal fact As Facture) As System.Type
			Return GetType(Editions.Publipostages.Quarelia.AvisPrelevementAutoControleLaitier)
		End Function

		Protected Overrides Function LoadRecu(ByVal fact As Facture) As System.Type
			Return GetType(Editions.Publipostages.Quarelia.RecuControleLaitier)
		End Function

#End Region

	End Class
End Namespace
