' Adapts the DalteRio livestock order form to pig equipment orders. After articles change, it
' turns the PORT_PORCS article on or off depending on whether the group-1 articles carry any
' quantity, recomputes the totals and asks listeners to refresh that article and the whole order.
' Validation rejects an order from a Cheptel that has no active pig production or no active pig
' site before the base checks run. The remaining overrides choose the pig-specific print
' templates, with a separate manufacturer template for code "C".
Imports Lordaren.Facturation.Objets
Imports Lordaren.Elevage.Objets.Belterex
Imports GallaTor.UI.Core
Imports GallaTor.Objets.Core
Imports Lordaren.Facturation.Objets.ModeleCommande
Imports GallaTor.Extensions

Namespace Objets.ModeleCommande.DalteRio

    Public NotInheritable Class BonMaterielPorcins
        Inherits ElevageDalteRioBonCommande

        Public Sub New(ByVal bon As BonCommande)
            MyBase.New(bon)
        End Sub

        Protected Overrides Sub InternalMajArticleSpecifique(cde As Commande)
            If cde Is Nothing Then Throw New ArgumentNullException("cde")

            ' on compte les articles du groupe 1
            Dim nb As Decimal = 0D
            ' Sums NombreElement over the group-1 articles only. For example, group-1 lines of 3
            ' and 2 plus a group-2 line of 4 give nb = 5.
            For Each ca As CdeArticle In cde.Articles
                If ca.RangGroupe = 1 Then
                    nb += ca.NombreElement
                End If
            Next

            ' il faut déterminer ou est l'article forfait port
            Dim rang As Integer = -1
            ' Only the first article whose tariff reference is PORT_PORCS is used. If there is
            ' none, rang stays -1 and the method changes nothing and raises no events.
            For i As Integer = 0 To cde.Articles.Count - 1
                If cde.Articles(i).TarifArticle.CodeReference = "PORT_PORCS" Then
                    rang = i
                    Exit For
                End If
            Next

            ' on met à jour
            If rang <> -1 Then
                With cde.Articles(rang)
                    ' The PORT_PORCS line is all-or-nothing: nb = 5 or nb = 0.5 both give quantity
                    ' 1, and only nb = 0 gives 0. When AvecFabricant is set, the order's
                    ' manufacturer code is cleared or set to Fabricant at the same time.
                    If nb = 0 Then
                        .NombreElement = 0
                        If AvecFabricant Then cde.CodeFabricant = ""
                    Else
                        .NombreElement = 1
                        If AvecFabricant Then cde.CodeFabricant = Fabricant
                    End If
                End With

                ' recalcul
                cde.RecalculTotaux()
                ' Totals are recomputed before these events, so handlers refreshing the article
                ' and the whole order see the new amounts.
                OnRequireArticleMaj(New CdeArticleEventArgs(cde.Articles(rang)))
                OnRequireGlobalMaj(EventArgs.Empty)
            End If
        End Sub

        Public Overrides Function ValidateCommande(cde As Commande) As Boolean
            If cde Is Nothing Then Throw New ArgumentNullException("cde")

            ' Only Cheptel tiers get the pig-activity checks; any other tiers goes straight to the
            ' base validation.
            Dim cheptel As Cheptel = TryCast(cde.Tiers, Cheptel)
            If cheptel IsNot Nothing Then
                Dim titre As String = "Commande - Saisie incomplète [ID: {0}]".ToFormatInvariant(cde.IdCommande)
                Dim production = cheptel.GetProductionActive("P")
                ' Each failed check shows a warning whose title carries the order ID and returns
                ' False, so the base validation never runs.
                If production Is Nothing Then
                    GallaTor.UI.Core.UserMessage.MessageWarning(titre, "Le cheptel qui passe commande n'est pas actif au niveau de l'espèce porcine !")
                    Return False
                End If
                Dim sites = cheptel.GetEntitesActives("P")
                If sites.Count = 0 Then
                    GallaTor.UI.Core.UserMessage.MessageWarning(titre, "Le cheptel qui passe commande n'a pas de site porcin actif !")
                    Return False
                End If
            End If

            Return MyBase.ValidateCommande(cde)
        End Function

        Protected Overrides Function LoadAvisPrelevement(fact As Facture) As Type
            Return GetType(Editions.Publipostages.DalteRio.AvisPrelevementAutoPorcins)
        End Function

        Protected Overrides Function LoadRecu(fact As Facture) As Type
            Return GetType(Editions.Publipostages.DalteRio.RecuPorcins)
        End Function

        Protected Overrides Function LoadBonCommandeFabricant(cde As Commande) As Type
            If cde Is Nothing Then Throw New ArgumentNullException("cde")

            ' A manufacturer code of "C" picks the PorcinBonCommandeChevillot template. Every
            ' other code, including an empty one, falls back to the base choice.
            If cde.CodeFabricant = "C" Then
                Return GetType(Editions.Publipostages.DalteRio.PorcinBonCommandeChevillot)
            Else
                Return MyBase.LoadBonCommandeFabricant(cde)
            End If
        End Function

    End Class

End Namespace
