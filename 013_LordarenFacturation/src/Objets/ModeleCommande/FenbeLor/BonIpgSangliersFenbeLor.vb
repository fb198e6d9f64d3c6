' Specialises the FenbeLor order form for wild boar IPG orders. InternalMajArticleSpecifique adds
' up the quantities of group-rank articles that have a tariff and sets the PORT_PORCS line to 0 or
' 1 from that sum. It also clears or sets the order's manufacturer code when the base form uses
' one. It then recalculates totals and raises the update notifications. ValidateCommande requires
' an active "P" production and site for a Cheptel client, and the Load overrides pick the mailing
' templates.
Imports Lordaren.Elevage.Objets.Belterex
Imports GallaTor.Extensions

Namespace Objets.ModeleCommande.FenbeLor

    Public NotInheritable Class BonIpgSangliersFenbeLor
        Inherits ElevageFenbeLorBonCommande

        Public Sub New(ByVal bon As BonCommande)
            MyBase.New(bon)
        End Sub


        ''' <summary>
        ''' The articles are summed in a first pass and the shipping line is found in a second, so
        ''' the shipping quantity depends on the whole order, not on where the shipping line sits.
        ''' </summary>
        Protected Overrides Sub InternalMajArticleSpecifique(ByVal cde As Commande)
            If cde Is Nothing Then
                Throw New ArgumentNullException("cde")
            End If

            'regarde s'il y a un ge-techpro ou 2éme  fiche site dans la liste
            Dim nbAdherents As Decimal = 0
            ' Only articles with a tariff are counted, and both rank 1 and rank 2 count whatever
            ' the order year. Example: rank 1 with quantity 2, rank 2 with quantity 3 and an
            ' untariffed rank-1 article with quantity 4 give 5.
            For Each art As CdeArticle In cde.Articles
                If art.HasTarifArticle Then
                    If art.RangGroupe = 1 Then
                        nbAdherents += art.NombreElement
                    End If
                    If art.RangGroupe = 2 Then
                        nbAdherents += art.NombreElement
                    End If
                End If

            Next

            'cherche le port
            Dim rangPort As Integer = -1
            ' Takes the index of the first tariffed article whose code is PORT_PORCS. If there is
            ' none, rangPort stays -1 and nothing below runs.
            For a As Integer = 0 To cde.Articles.Count - 1
                If cde.Articles(a).HasTarifArticle Then
                    If cde.Articles(a).TarifArticle.CodeReference = "PORT_PORCS" Then
                        rangPort = a
                        Exit For
                    End If
                End If
            Next

            'si le port est trouvé
            If rangPort <> -1 Then
                With cde.Articles(rangPort)

                    'flag port gratuit
                    If nbAdherents = 0 Then
                        ' A zero sum sets the shipping line to 0. The manufacturer code is emptied
                        ' only when the base form works with a manufacturer.
                        .NombreElement = 0
                        If MyBase.AvecFabricant Then
                            cde.CodeFabricant = ""  'reset du fabricant
                        End If
                    Else
                        ' Any non-zero sum sets the shipping line to exactly one unit and copies
                        ' the base form's manufacturer onto the order.
                        .NombreElement = 1
                        If MyBase.AvecFabricant Then
                            cde.CodeFabricant = MyBase.Fabricant
                        End If
                    End If
                End With

                ' Totals are recalculated before the notifications so that article and global
                ' listeners read updated amounts.
                cde.RecalculTotaux()                                'maj totaux
                OnRequireArticleMaj(New CdeArticleEventArgs(cde.Articles(rangPort)))
                OnRequireGlobalMaj(EventArgs.Empty)
            End If
        End Sub

        Public Overrides Function ValidateCommande(ByVal cde As Commande) As Boolean
            If cde Is Nothing Then
                Throw New ArgumentNullException("cde")
            End If

            ' Only a Cheptel client goes through the "P" checks; any other Tiers, or none, goes
            ' straight to the base validation.
            Dim cheptel As Cheptel = TryCast(cde.Tiers, Cheptel)

            If cheptel IsNot Nothing Then
                Dim infoErrors As String = "Commande - Saisie incomplète [ID: {0}]".ToFormatInvariant(cde.IdCommande)

                ' Each failed check shows a warning titled with the order ID and returns False, so
                ' the base validation is skipped.
                If cheptel.GetProductionActive("P") Is Nothing Then
                    GallaTor.UI.Core.UserMessage.MessageWarning(infoErrors, "Le cheptel qui passe commande n'est pas actif au niveau de l'espèce porcine !")
                    Return False
                End If

                If cheptel.GetEntitesActives("P").Count = 0 Then
                    GallaTor.UI.Core.UserMessage.MessageWarning(infoErrors, "Le cheptel qui passe commande n'a pas de site porcin actif !")
                    Return False
                End If
            End If

            Return MyBase.ValidateCommande(cde)
        End Function

#Region " Publipostage "

        ''' <summary>
        ''' Direct debit notices and receipts always use the pig templates for these invoices.
        ''' </summary>
        Protected Overrides Function LoadAvisPrelevement(ByVal fact As Facture) As Type
            Return GetType(Editions.Publipostages.FenbeLor.AvisPrelevementAutoPorcins)
        End Function

        Protected Overrides Function LoadRecu(fact As Facture) As Type
            Return GetType(Editions.Publipostages.FenbeLor.RecuPorcins)
        End Function

        Protected Overrides Function LoadBonCommandeFabricant(ByVal cde As Commande) As Type
            If cde Is Nothing Then
                Throw New ArgumentNullException("cde")
            End If

            ' Manufacturer code C gets the wild boar order template; any other code uses the base
            ' choice.
            If cde.CodeFabricant = "C" Then
                Return GetType(Editions.Publipostages.FenbeLor.SangliersBonCommandeChevillot)
            End If

            Return MyBase.LoadBonCommandeFabricant(cde)
        End Function
#End Region

    End Class

End Namespace
