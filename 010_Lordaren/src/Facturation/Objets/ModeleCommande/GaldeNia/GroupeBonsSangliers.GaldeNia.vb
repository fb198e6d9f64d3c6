' Sets the flat carriage and fee lines, checks the ordering Cheptel, and picks the edition types.
' InternalMajArticleSpecifique may write CodeFabricant, and LoadBonCommandeFabricant reads it
' later to choose SangliersBonCommandeChevillot. ValidateCommande has no confirm-and-continue
' path: a missing active "P" production or site always rejects the order before the base rules
' run.
Imports Lordaren.Facturation.Editions.Publipostages
Imports Lordaren.Facturation.Editions.Publipostages.GaldeNia
Imports Lordaren.Facturation.Objets
Imports Lordaren.Elevage.Objets.Belterex
Imports GallaTor.Extensions


Namespace Facturation.Objets.ModeleCommande.GaldeNia

	''' <summary>
	''' Wild-boar identification order. The line rules copy BonIpgPorcinsGaldeNia; the two copies are
	''' independent, so a change in one does not reach the other.
	''' </summary>
	Public NotInheritable Class BonIpgSangliersGaldeNia
		Inherits ElevageGaldeNiaBonCommande

		Public Sub New(bon As BonCommande)
			MyBase.New(bon)

		End Sub

		''' <summary>
		''' From Annee 2023 both PORT_CHEV and FRAIS_GEST must exist, or the order is left
		''' unchanged; earlier orders adjust PORT_PORCS alone. Each line is set to a flat 0 or 1
		''' whatever the ordered quantity.
		''' </summary>
		Protected Overrides Sub InternalMajArticleSpecifique(cde As Commande)
			If cde Is Nothing Then
				Throw New ArgumentNullException(NameOf(cde))
			End If

            If (cde.Annee >= 2023) Then

                ' Totals are taken before any fee line changes. Example: Annee 2023, group 1 = 0,
                ' group 2 = 0, group 3 = 2 gives material 0 and carnets 2, so carriage becomes 0
                ' and fees become 1.
                Dim totalArticlesMaterielFac As Decimal = GetTotalMateriel(cde)
                Dim totalCarnets As Decimal = GetTotalCarnets(cde)

                Dim indexPort As Integer = -1

                ' Stops at the first matching line, so a second PORT_CHEV line is never adjusted.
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

                    ' This search runs only once carriage is found; without FRAIS_GEST the
                    ' carriage line is left as it is too.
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
                            ' Carriage follows material only. Under AvecFabricant, CodeFabricant
                            ' becomes empty for zero material and Fabricant otherwise, which
                            ' steers LoadBonCommandeFabricant.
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
                            ' Fees are charged when material or carnets are non-zero, so carnets
                            ' alone are enough to set this line to 1.
                            If totalArticlesMaterielFac + totalCarnets = 0 Then
                                .NombreElement = 0
                            Else
                                .NombreElement = 1
                            End If
                        End With

                        ' Totals are rebuilt first so the per-line events and the closing global
                        ' event report the new amounts.
                        cde.RecalculTotaux()
                        OnRequireArticleMaj(New CdeArticleEventArgs(cde.Articles(indexPort)))
                        OnRequireArticleMaj(New CdeArticleEventArgs(cde.Articles(indexFrais)))
                        OnRequireGlobalMaj(EventArgs.Empty)

                        Return
                    End If
                End If

            Else
                'Précédemment
                Dim totalArticlesMaterielFac As Decimal = GetTotalMateriel(cde)
                Dim indexPort As Integer = -1

                ' Before 2023 only the PORT_PORCS carriage line exists, and the first-match rule
                ' applies here too.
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
        ''' Checks run only when Tiers is a Cheptel. The production check comes before the site
        ''' lookup, so an order with no active production never reaches the site query.
        ''' </summary>
        Public Overrides Function ValidateCommande(cde As Commande) As Boolean
            If cde Is Nothing Then
                Throw New ArgumentNullException(NameOf(cde))
            End If

            Dim cheptelTiers As Cheptel = TryCast(cde.Tiers, Cheptel)
            If cheptelTiers IsNot Nothing Then
                Dim cle_Message As String = "Commande - Saisie incomplète [ID: {0}]".ToFormatInvariant(cde.IdCommande)
                Dim prodPorcActive As PeriodeProduction = cheptelTiers.GetProductionActive("P")
                ' Rejects whatever is ordered, even with zero material, and the user is not asked
                ' whether to continue.
                If prodPorcActive Is Nothing Then
                    GallaTor.UI.Core.UserMessage.MessageWarning(cle_Message, "Le cheptel qui passe commande n'est pas actif au niveau de l'espèce porcine !")
                    Return False
                End If
                Dim sitesPorcActif As EntiteTracabiliteCollection = cheptelTiers.GetEntitesActives("P")
                ' Reached only with an active production; zero active "P" sites also rejects the
                ' order outright.
                If sitesPorcActif.Count = 0 Then
                    GallaTor.UI.Core.UserMessage.MessageWarning(cle_Message, "Le cheptel qui passe commande n'a pas de site porcin actif !")
                    Return False
                End If
            End If

            Return MyBase.ValidateCommande(cde)
        End Function

		''' <summary>
		''' Counts rank-group 1 quantities, and also group 2 quantities from Annee 2014 on. Example:
		''' group 1 = 1 and group 2 = 4 gives 5 in 2014 but 1 in 2013.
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
        ''' Counts rank-group 3 quantities; used only by the 2023 fee-line rule.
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
		''' Only CodeFabricant "C" maps to SangliersBonCommandeChevillot; every other value,
		''' including the empty code, uses the base selection.
		''' </summary>
		Protected Overrides Function LoadBonCommandeFabricant(cde As Commande) As Type
			If cde Is Nothing Then
				Throw New ArgumentNullException(NameOf(cde))
			End If

			If (cde.CodeFabricant <> "C") Then
				Return MyBase.LoadBonCommandeFabricant(cde)
			End If

            Return GetType(SangliersBonCommandeChevillot)
        End Function
	End Class

End Namespace
