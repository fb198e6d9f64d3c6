' Order model with two roles. Its article update fills a missing SecteurCL from the customer
' cheptel's active UniteLaitiere and asks for a global refresh. Its validation enforces the
' sector, month and date rules for orders from 2008 on before handing over to the base. Edition
' hooks return AvisPrelevementAutoControleLaitier and RecuControleLaitier for any invoice.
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
	Public NotInheritable Class BonControleLaitierQuarelia
		Inherits ElevageQuareliaBonCommande

		Public Sub New(ByVal bon As BonCommande)
			MyBase.New(bon)
		End Sub

		Protected Overrides Sub InternalMajArticleSpecifique(ByVal cde As Commande)
			If cde Is Nothing Then Throw New ArgumentNullException("cde")
			' Years before 2009 are left untouched, so a 2008 order gets no automatic sector yet
			' ValidateCommande still requires one.
			If cde.Annee < 2009 Then Exit Sub

			Dim chep As Elevage.Objets.Belterex.Cheptel = TryCast(cde.Tiers, Elevage.Objets.Belterex.Cheptel)

			' The sector is only filled when empty, so a value entered by the user is kept; a
			' Tiers that is not a Cheptel, or one without an active UniteLaitiere, leaves it
			' empty.
			If String.IsNullOrEmpty(cde.SecteurCL) AndAlso chep IsNot Nothing AndAlso chep.UniteLaitiereActive IsNot Nothing Then _
				cde.SecteurCL = chep.UniteLaitiereActive.NumSecteur

			' Totals are recomputed and a global update raised even when the sector was not
			' changed.
			cde.RecalculTotaux()
			Me.OnRequireGlobalMaj(EventArgs.Empty)
		End Sub

		Public Overrides Function ValidateCommande(ByVal cde As Commande) As Boolean
			If cde Is Nothing Then Throw New ArgumentNullException("cde")

			Dim msgTitreIncomplete As String = "Commande - Saisie incomplète [ID: {0}]".ToFormatInvariant(cde.IdCommande)
			Dim msgTitreFaux As String = "Commande - Saisie non valide [ID: {0}]".ToFormatInvariant(cde.IdCommande)

			If cde.Annee >= 2008 Then
				If String.IsNullOrEmpty(cde.SecteurCL) Then
					GallaTor.UI.Core.UserMessage.MessageWarning(msgTitreIncomplete, "Le secteur CL est obligatoire pour une prestation Contrôle Laitier.")
					Return False
				End If
				' 00 is treated as no month chosen and rejected before any period date is derived.
				If cde.MoisCL = "00" Then
					GallaTor.UI.Core.UserMessage.MessageWarning(msgTitreIncomplete, "Le mois de référence est obligatoire pour une prestation Contrôle Laitier.")
					Return False
				End If
				' B0 skips the date check. Otherwise the period's last day must be before the
				' creation date; month 07 is exempt.
				If cde.MoisCL <> "B0" Then
					Dim dtFinMoisCL As Date = cde.Annee.DonneDernierJourPeriode(cde.MoisCL)
					' Compare returning 0 also fails the check: a period ending on the creation
					' day is rejected.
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
