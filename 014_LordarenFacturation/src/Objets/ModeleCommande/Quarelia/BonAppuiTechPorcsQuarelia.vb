Option Explicit On
Option Strict On
Option Infer Off

Imports Lordaren.Facturation.Objets

Namespace Objets.ModeleCommande.Quarelia
	''' <summary>
	''' Représente un enregistrement de la table dbo.BonCommande.
	''' Modèle de commande de type note d'honoraires.
	''' </summary>
	Public NotInheritable Class BonAppuiTechPorcsQuarelia
		Inherits ElevageQuareliaBonCommande

		Public Sub New(ByVal bon As BonCommande)
			MyBase.New(bon)
		End Sub

		''' <summary>
		''' Nothing specific to this model: no flat-fee line is forced here.
		''' </summary>
		Protected Overrides Sub InternalMajArticleSpecifique(ByVal cde As Commande)
			'' Rien de spécial à faire
		End Sub

#Region " Editions "

		''' <summary>
		''' Same Divers templates as the sheep support and bovine civil-status models; changing them
		''' here affects only this model.
		''' </summary>
		Protected Overrides Function LoadAvisPrelevement(ByVal fact As Facture) As System.Type
			Return GetType(Editions.Publipostages.Quarelia.AvisPrelevementAutoDivers)
		End Function

		Protected Overrides Function LoadRecu(ByVal fact As Facture) As System.Type
			Return GetType(Editions.Publipostages.Quarelia.RecuDivers)
		End Function

#End Region

	End Class
End Namespace
