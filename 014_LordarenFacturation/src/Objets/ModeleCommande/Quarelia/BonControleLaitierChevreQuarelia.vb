' Order model whose validation adds sector, month and date rules for orders from year 2008 on,
' then defers to the base validation. Its rules match those of BonControleLaitierQuarelia, but its
' article update does nothing. Edition hooks return AvisPrelevementAutoControleLaitier and
' RecuControleLaitier for every invoice.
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
	Public NotInheritable Class BonControleLaitierChevreQuarelia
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
			Dim msgTitreFaux As String = "Commande - Saisie non valide [ID: {0}]".ToFormatInvariant(cde.IdCommande)

			' Orders before 2008 skip every rule below and go straight to the base validation.
			If cde.Annee >= 2008 Then
				If String.IsNullOrEmpty(cde.SecteurCL) Then
					GallaTor.UI.Core.UserMessage.MessageWarning(msgTitreIncomplete, "Le secteur CL est obligatoire pour une prestation Contrôle Laitier.")
					Return False
				End If
				' 00 counts as no month chosen; it is rejected before any date is derived from
				' MoisCL.
				If cde.MoisCL = "00" Then
					GallaTor.UI.Core.UserMessage.MessageWarning(msgTitreIncomplete, "Le mois de référence est obligatoire pour une prestation Contrôle Laitier.")
					Return False
				End If
				' B0 is never turned into a date. For other codes the period end from
				' DonneDernierJourPeriode is compared to DateCreation; Compare gives 0 or more
				' when the end falls on or after the creation day, which rejects the order unless
				' the code is 07.
				If cde.MoisCL <> "B0" Then
					Dim dtFinMoisCL As Date = cde.Annee.DonneDernierJourPeriode(cde.MoisCL)
					If cde.MoisCL <> "07" And Date.Compare(dtFinMoisCL, cde.DateCreation) >= 0 Then
						GallaTor.UI.Core.UserMessage.MessageWarning(msgTitreFaux, "Le mois de référence doit être strictment inférieur au mois de saisie.")
						Return False
					End If
				End If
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
