' Order form for cheptels with a "P" production. When articles change, the first PORT_PORCS
' article is set to 1 or 0 from the group-1 total, and the order's manufacturer code follows it
' when AvecFabricant is set. Validation refuses a cheptel with no active "P" production or no
' active "P" entity. The manufacturer form switches to PorcinBonCommandeChevillot for code "C".
Imports GallaTor.Extensions
Imports chc = Lordaren.Elevage.Objets.Belterex
Imports chf = Lordaren.Facturation.Objets
Imports chfe = Lordaren.Facturation.Editions.Publipostages

Namespace Objets.ModeleCommande.Quarelia

    Public NotInheritable Class BonIpgPorcins

        Inherits ElevageQuareliaBonCommande

        Public Sub New(ByVal bon As BonCommande)
            MyBase.New(bon)

        End Sub

        Protected Overrides Sub InternalMajArticleSpecifique(ByVal cde As chf.Commande)
            If (cde Is Nothing) Then Throw New ArgumentNullException("cde")

            Dim nbTotalAP As Decimal = 0

            For Each _art As chf.CdeArticle In cde.Articles
                If (_art.RangGroupe = 1) Then
                    nbTotalAP += _art.NombreElement
                End If
            Next

            ' -1 marks that no PORT_PORCS article exists. Only the first match is used; without
            ' any match the method changes nothing and raises no event.
            Dim index As Integer = -1

            For i As Integer = 0 To cde.Articles.Count - 1
                Dim objTarif As chf.TarifArticle = cde.Articles(i).TarifArticle

                If (objTarif.CodeReference = "PORT_PORCS") Then
                    index = i
                    Exit For
                End If
            Next

            If (index <> -1) Then
                With cde.Articles(index)
                    ' Only an exactly zero total clears the quantity. Any other total, even a
                    ' negative one, bills carriage once: a total of 12 gives 1.
                    If (nbTotalAP = 0D) Then
                        .NombreElement = 0
                        If (Me.AvecFabricant) Then
                            ' The manufacturer code is cleared together with the carriage and
                            ' restored from Fabricant when carriage is billed, so with
                            ' AvecFabricant it stays set only while carriage is billed.
                            cde.CodeFabricant = ""
                        End If
                    Else
                        .NombreElement = 1
                        If (Me.AvecFabricant) Then
                            cde.CodeFabricant = Fabricant
                        End If
                    End If
                End With

                ' Totals are recomputed first, then the article event is raised, then the global
                ' event, since CodeFabricant may have changed outside the article.
                cde.RecalculTotaux()
                Me.OnRequireArticleMaj(New CdeArticleEventArgs(cde.Articles(index)))
                Me.OnRequireGlobalMaj(System.EventArgs.Empty)
            End If
        End Sub

        Public Overrides Function ValidateCommande(ByVal cde As Lordaren.Facturation.Objets.Commande) As Boolean
            If (cde Is Nothing) Then Throw New ArgumentNullException("cde")

            Dim cheptel As chc.Cheptel = TryCast(cde.Tiers, chc.Cheptel)
            If (cheptel IsNot Nothing) Then
                Dim strMessage As String = "Commande - Saisie incomplète [ID: {0}]".ToFormatInvariant(cde.IdCommande)

                Dim prodP As chc.PeriodeProduction = cheptel.GetProductionActive("P")

                ' A missing "P" production is a hard refusal: a warning is shown and False is
                ' returned without asking.
                If (prodP Is Nothing) Then
                    GallaTor.UI.Core.UserMessage.MessageWarning(strMessage, "Le cheptel qui passe commande n'est pas actif au niveau de l'espèce porcine !")
                    Return False
                End If

                Dim lstEntites As GallaTor.Objets.Core.BaseEntityCollection(Of chc.EntiteTracabilite) = cheptel.GetEntitesActives("P")

                ' Even with the production active, at least one active "P" entity is required
                ' before the base validation runs.
                If (lstEntites.Count = 0) Then
                    GallaTor.UI.Core.UserMessage.MessageWarning(strMessage, "Le cheptel qui passe commande n'a pas de site porcin actif !")
                    Return False
                End If
            End If

            Return MyBase.ValidateCommande(cde)
        End Function

        Protected Overrides Function LoadAvisPrelevement(fact As Facture) As Type
            Return GetType(Editions.Publipostages.Quarelia.AvisPrelevementAutoPorcins)
        End Function

        Protected Overrides Function LoadRecu(fact As Facture) As Type
            Return GetType(Editions.Publipostages.Quarelia.RecuPorcins)
        End Function

        Protected Overrides Function LoadBonCommandeFabricant(ByVal cde As chf.Commande) As Type
            If (cde Is Nothing) Then Throw New ArgumentNullException("cde")

            ' Any code other than "C", including an empty one, falls back to the base form choice.
            If (cde.CodeFabricant <> "C") Then Return MyBase.LoadBonCommandeFabricant(cde)

            Return GetType(Editions.Publipostages.Quarelia.PorcinBonCommandeChevillot)
        End Function

    End Class

End Namespace
