' Sets the flat carriage and fee lines on an order, checks that the ordering Cheptel is active for
' code "P", and picks the invoice, receipt and supplier-order edition types.
' InternalMajArticleSpecifique reads material and carnets totals from the two helpers and sets
' each fee line to 0 or 1. When AvecFabricant is set, it also writes CodeFabricant, which
' LoadBonCommandeFabricant reads later to choose the "C" edition. ValidateCommande runs its own
' checks first and then defers to the base rules.
Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Editions.Publipostages.GaldeNia
Imports GallaTor.Extensions
Imports GallaTor.UI.Core

Namespace Facturation.Objets.ModeleCommande.GaldeNia
	Public NotInheritable Class BonIpgPorcinsGaldeNia
		Inherits ElevageGaldeNiaBonCommande

		Public Sub New(bon As BonCommande)
			MyBase.New(bon)
		End Sub

		''' <summary>
		''' From Annee 2023 both PORT_CHEV and FRAIS_GEST must be present, or no line is changed;
		''' earlier orders use only PORT_PORCS. Each line gets a flat quantity of 0 or 1, not a
		''' per-item count, so material of 7 gives carriage 1, the same as material of 1.
		''' </summary>
		Protected Overrides Sub InternalMajArticleSpecifique(cde As Commande)
			If cde Is Nothing Then
				Throw New ArgumentNullException(NameOf(cde))
			End If

			If (cde.Annee >= 2023) Then

                ' Both totals are read before any line quantity is changed below. Example: Annee
                ' 2024, group 1 = 3, group 2 = 2, group 3 = 0 gives material 5 and carnets 0, so
                ' carriage is 1 and fees are 1.
                Dim totalArticlesMaterielFac As Decimal = GetTotalMateriel(cde)
                Dim totalCarnets As Decimal = GetTotalCarnets(cde)

                Dim indexPort As Integer = -1

                ' Only the first line with this reference is used, because Exit For stops at it.
                For i As Integer = 0 To cde.Articles.Count - 1
					If cde.Articles(i).HasTarifArticle AndAlso
					cde.Articles(i).TarifArticle.CodeReference = "PORT_CHEV" Then
						indexPort = i
						Exit For
					End If
				Next

				'Si on a trouvé les deux articles, 
				'on fait l'incrémentation en fonction des quantités d'articles de la commande
				If indexPort <> -1 Then

					Dim indexFrais As Integer = -1
					For j As Integer = 0 To cde.Articles.Count - 1
						If cde.Articles(j).HasTarifArticle AndAlso
						cde.Articles(j).TarifArticle.CodeReference = "FRAIS_GEST" Then
							indexFrais = j
							Exit For
						End If
					Next

					If indexFrais <> -1 Then
						'Incrémente le port
						With cde.Articles(indexPort)
							' Carriage depends on material alone. With AvecFabricant,
							' CodeFabricant is cleared when no material is ordered and set to
							' Fabricant otherwise.
							If totalArticlesMaterielFac = 0 Then
								.NombreElement = 0
								If AvecFabricant Then
									cde.CodeFabricant = ""
								End If
							Else
								.NombreElement = 1
								If AvecFabricant Then
									cde.CodeFabricant = Fabricant
								End If
							End If
						End With
						' Incrémente les frais de gestion 
						With cde.Articles(indexFrais)
							' Fees also count carnets: material 0 with carnets 4 gives carriage 0
							' but fees 1.
							If totalArticlesMaterielFac + totalCarnets = 0 Then
								.NombreElement = 0
							Else
								.NombreElement = 1
							End If
						End With

						' Totals are recomputed before the events are raised, so handlers see the
						' new amounts; each changed line gets its own event, followed by one
						' global event.
						cde.RecalculTotaux()
                        OnRequireArticleMaj(New CdeArticleEventArgs(cde.Articles(indexPort)))
                        OnRequireArticleMaj(New CdeArticleEventArgs(cde.Articles(indexFrais)))
                        OnRequireGlobalMaj(EventArgs.Empty)

                        Return
					End If
				End If

			Else
                'Précédemment : 
				Dim totalArticlesMaterielFac As Decimal = GetTotalMateriel(cde)
				Dim indexPort As Integer = -1

                For i As Integer = 0 To cde.Articles.Count - 1
                    If cde.Articles(i).HasTarifArticle AndAlso
					cde.Articles(i).TarifArticle.CodeReference = "PORT_PORCS" Then
						indexPort = i
						Exit For
					End If
				Next

				'Si on a trouvé un article de port 

				If indexPort <> -1 Then

					'Incrémente le port
					With cde.Articles(indexPort)

						If totalArticlesMaterielFac = 0 Then
							.NombreElement = 0
							If AvecFabricant Then
								cde.CodeFabricant = ""
							End If
						Else
							.NombreElement = 1
							If AvecFabricant Then
								cde.CodeFabricant = Fabricant
							End If
						End If

					End With


					cde.RecalculTotaux()
                    OnRequireArticleMaj(New CdeArticleEventArgs(cde.Articles(indexPort)))
                    OnRequireGlobalMaj(EventArgs.Empty)

                End If
            End If
		End Sub


		''' <summary>
		''' Only runs its checks when Tiers is a Cheptel. The site check is reached only when an
		''' active production exists. With billed material (total &gt; 0), either gap blocks the
		''' order with a warning; without material the user may continue, and Yes falls through to
		''' the base validation.
		''' </summary>
		Public Overrides Function ValidateCommande(cde As Commande) As Boolean
			If cde Is Nothing Then
				Throw New ArgumentNullException(NameOf(cde))
			End If

			Dim cheptelTiers As Cheptel = TryCast(cde.Tiers, Cheptel)
			Dim totalArticlesFac As Decimal = GetTotalMateriel(cde)
			If cheptelTiers IsNot Nothing Then
				Dim cle_Message As String = "Commande - Saisie incomplète [ID: {0}]".ToFormatInvariant(cde.IdCommande)
				Dim prodPorcActive As PeriodeProduction = cheptelTiers.GetProductionActive("P")
				Dim sitesPorcActif As EntiteTracabiliteCollection = cheptelTiers.GetEntitesActives("P")
				If prodPorcActive Is Nothing Then
					If totalArticlesFac > 0 Then
                        GallaTor.UI.Core.UserMessage.MessageWarning(cle_Message, "Le cheptel qui passe commande n'est pas actif au niveau de l'espèce porcine !")
                        Return False
                    Else
                        If GallaTor.UI.Core.UserMessage.MessageQuestion(MessageQuestionType.YesNo, cle_Message, "Le cheptel qui passe commande n'est pas actif au niveau de l'espèce porcine !" & Environment.NewLine & "Voulez-vous continuer ?") = UserMessageResponse.No Then
                            Return False
						End If
					End If
				ElseIf sitesPorcActif.Count = 0 Then
					If totalArticlesFac > 0 Then
                        GallaTor.UI.Core.UserMessage.MessageWarning(cle_Message, "Le cheptel qui passe commande n'a pas de site porcin actif !")
                        Return False
                    Else
                        If GallaTor.UI.Core.UserMessage.MessageQuestion(MessageQuestionType.YesNo, cle_Message, "Le cheptel qui passe commande n'a pas de site porcin actif !" & Environment.NewLine & "Voulez-vous continuer ?") = UserMessageResponse.No Then
                            Return False
						End If
					End If
				End If
			End If

			Return MyBase.ValidateCommande(cde)
		End Function

		''' <summary>
		''' Sums NombreElement for rank-group 1 lines, and adds group 2 lines when Annee is 2014 or
		''' later. Example: group 1 = 3 and group 2 = 2 gives 5 in 2014 but 3 in 2013.
		''' </summary>
		Private Shared Function GetTotalMateriel(cde As Commande) As Decimal
			Dim totalArticlesFac As Decimal = 0
			For Each cdeArt As CdeArticle In cde.Articles
				If (cdeArt.RangGroupe = 1) Then
					totalArticlesFac += cdeArt.NombreElement
				End If
				If cde.Annee >= 2014 AndAlso (cdeArt.RangGroupe = 2) Then
					totalArticlesFac += cdeArt.NombreElement
				End If
			Next

			Return totalArticlesFac
		End Function

		''' <summary>
		''' Sums NombreElement for rank-group 3 lines; it feeds only the 2023 fee rule.
		''' </summary>
		Private Shared Function GetTotalCarnets(cde As Commande) As Decimal
			Dim totalArticlesFac As Decimal = 0
			For Each cdeArt As CdeArticle In cde.Articles
				If (cdeArt.RangGroupe = 3) Then
					totalArticlesFac += cdeArt.NombreElement
				End If
			Next

			Return totalArticlesFac
		End Function

		Protected Overrides Function LoadAvisPrelevement(fact As Facture) As Type
			Return GetType(AvisPrelevementAutoPorcins)
		End Function

		Protected Overrides Function LoadRecu(fact As Facture) As Type
			Return GetType(RecuPorcins)
		End Function

		''' <summary>
		''' CodeFabricant "C" selects PorcinBonCommandeChevillot. Any other value, including the
		''' empty code set when no material is ordered, falls back to the base choice.
		''' </summary>
		Protected Overrides Function LoadBonCommandeFabricant(cde As Commande) As Type
			If cde Is Nothing Then
				Throw New ArgumentNullException(NameOf(cde))
			End If

			If (cde.CodeFabricant <> "C") Then
				Return MyBase.LoadBonCommandeFabricant(cde)
			End If

			Return GetType(PorcinBonCommandeChevillot)

		End Function

	End Class
End Namespace
