' Adjusts and validates cattle order forms whose rules depend on the form's UniqueId. After an
' order's articles change, it sets the shipping-fee article to one unit when qualifying articles
' carry a positive total quantity and to zero otherwise. It recalculates the order totals and
' raises OnRequireArticleMaj with that article. Validation may first ask about herds without
' active cattle production, then either asks about manual mode or defers to the base class. It
' also supplies bovine document types for direct-debit notices and receipts.
Imports GallaTor.Extensions
Imports Lordaren.Facturation.Editions.Publipostages.GaldeNia
Imports Lordaren.Facturation.Objets

Namespace Facturation.Objets.ModeleCommande.GaldeNia
Public NotInheritable Class BonIpgBovinsGaldeNia
    Inherits ElevageGaldeNiaBonCommande

    Public Sub New(ByVal bon As BonCommande)
        MyBase.New(bon)
    End Sub

    Protected Overrides Sub InternalMajArticleSpecifique(cde As Commande)
        If cde Is Nothing Then
            Throw New ArgumentNullException("cde")
        End If

        ' Only the sign of this sum matters. For example, quantities 3 and 0 sum to 3, so the fee
        ' becomes 1. UniqueIds not listed below leave the fee article untouched.
        Dim mdFraisPortTotaux As Decimal = 0
        Select Case UniqueId
            ' Electronic variants count group 1 only and target the PORT_ELECT article rather than
            ' FRAIS_PORT.
            Case "IPGBO_R2ELEC_2024", "IPGBO_R2ELEC_2025", "IPGBO_R2ELEC_2026"

                For Each article In cde.Articles
                    If article.RangGroupe = 1 Then
                        mdFraisPortTotaux += article.NombreElement
                    End If
                Next
                For Each cliArt In cde.Articles
                    If cliArt.TarifArticle.CodeReference = "PORT_ELECT" Then
                        ' Totals are recalculated right after each fee change, before the event
                        ' fires, so listeners see amounts that match the new quantity.
                        cliArt.NombreElement = CDec(If(mdFraisPortTotaux > 0, 1, 0))
                        cde.RecalculTotaux()

                        OnRequireArticleMaj(New CdeArticleEventArgs(cliArt))
                    End If
                Next

            Case "IPGBO_2020",
                 "IPGBO_2021",
                 "IPGBO_2022_S1",
                 "IPGBO_2022_S2",
                 "IPGBO_2023",
                 "IPGBO_2024",
                 "IPGBO_2025",
                 "IPGBO_2026"

                For Each article In cde.Articles
                    ' Both groups 1 and 2 feed the sum here, so an order with only group-2
                    ' articles still gets the fee.
                    If (article.RangGroupe = 1) Or (article.RangGroupe = 2) Then
                        mdFraisPortTotaux += article.NombreElement
                    End If
                Next

                For Each cliArt In cde.Articles
                    If cliArt.TarifArticle.CodeReference = "FRAIS_PORT" Then
                        cliArt.NombreElement = CDec(If(mdFraisPortTotaux > 0, 1, 0))
                        cde.RecalculTotaux()

                        OnRequireArticleMaj(New CdeArticleEventArgs(cliArt))
                    End If
                Next

            Case "IPGBO_2017",
                 "IPGBO_2018",
                 "IPGBO_2019"

                For Each article In cde.Articles
                    ' Article rank 3 in group 1 is excluded. An order whose only quantity is 5 on
                    ' that article sums to 0, so the fee is set to 0.
                    If (article.RangGroupe = 1) And (article.RangArticle <> 3) Then
                        mdFraisPortTotaux += article.NombreElement
                    End If
                Next

                For Each cliArt In cde.Articles
                    If cliArt.TarifArticle.CodeReference = "FRAIS_PORT" Then
                        cliArt.NombreElement = CDec(If(mdFraisPortTotaux > 0, 1, 0))
                        cde.RecalculTotaux()

                        OnRequireArticleMaj(New CdeArticleEventArgs(cliArt))
                    End If
                Next
        End Select

    End Sub

    Public Overrides Function ValidateCommande(cde As Commande) As Boolean
        If cde Is Nothing Then
            Throw New ArgumentNullException("cde")
        End If

        ' A missing tiers, or one that is not a Cheptel, skips the herd check entirely.
        Dim cheptel = TryCast(cde.Tiers, Lordaren.Elevage.Objets.Belterex.Cheptel)
        If cheptel IsNot Nothing Then
            Dim sTitreSaisie = "Commande - Saisie incomplète [ID: {0}]".ToFormatInvariant(cde.IdCommande)

            ' When the herd has no active cattle production, a No ends validation.
            ' A Yes goes on to the manual-mode prompt and the base validation.
            If cheptel.GetProductionActive("B") Is Nothing Then
                If GallaTor.UI.Core.UserMessage.MessageQuestion(
                        GallaTor.UI.Core.MessageQuestionType.YesNoWarning,
                        sTitreSaisie,
                        "Le cheptel qui passe commande n'est pas actif au niveau de l'espèce bovine." & Environment.NewLine &
                        "Voulez-vous quand-même facturer ce cheptel ?") <> GallaTor.UI.Core.UserMessageResponse.Yes Then
                    Return False
                End If
            End If
        End If

        ' Contains is case-sensitive. A manual form returns the user's answer directly and never
        ' runs the base validation.
        If UniqueId.Contains("MANUEL") Then
            Return GallaTor.UI.Core.UserMessage.MessageQuestion(
                    GallaTor.UI.Core.MessageQuestionType.YesNoWarning,
                    "ATTENTION",
                    "Cette saisie de facturation est paramètrée en mode <MANUEL>. Aucun automatisme (frais de ports, urgent, ...) n'est réalisé et c'est à vous de saisir l'ensemble des quantités à facturer pour chaque rubrique." & Environment.NewLine &
                    "Etes-vous sûr de vouloir facturer cette commande dans ce mode ?") = GallaTor.UI.Core.UserMessageResponse.Yes
        Else
            Return MyBase.ValidateCommande(cde)
        End If
    End Function

    ''' <summary>
    ''' The same bovine notice type is returned for every invoice, because the argument is not used.
    ''' </summary>
    Protected Overrides Function LoadAvisPrelevement(fact As Facture) As Type
        Return GetType(AvisPrelevementAutoBovin)
    End Function

    ''' <summary>
    ''' The receipt type is likewise fixed to RecuBovin whatever invoice is passed.
    ''' </summary>
    Protected Overrides Function LoadRecu(fact As Facture) As Type
        Return GetType(RecuBovin)
    End Function
End Class
End Namespace
