' Order form whose article quantities follow rules chosen by the loaded form's UniqueId.
' InternalMajArticleSpecifique first sums the quantities of the counted articles. A second pass
' over the articles sets the PORT... and SUB_ articles from those sums, recalculating the order
' totals and raising OnRequireArticleMaj for each article it touches. Validation asks before
' invoicing a cheptel with neither an "O" nor a "C" production active. Invoices use the
' AvisPrelevementAutoOvinCaprin and RecuOvinCaprin editions.
Imports GallaTor.Extensions
Imports chc = Lordaren.Elevage.Objets.Belterex
Imports chf = Lordaren.Facturation.Objets
Imports chfe = Lordaren.Facturation.Editions.Publipostages

Namespace Objets.ModeleCommande.Quarelia

    Public NotInheritable Class BonIpgOvinsCaprins

        Inherits ElevageQuareliaBonCommande

        Public Sub New(ByVal bon As BonCommande)
            MyBase.New(bon)

        End Sub

        Protected Overrides Sub InternalMajArticleSpecifique(ByVal cde As chf.Commande)
            If (cde Is Nothing) Then Throw New ArgumentNullException("cde")

            ' Running sums of NombreElement. Each UniqueId branch feeds only some of them, and the
            ' rest stay at zero.
            Dim nbTotalBO As Decimal = 0
            Dim nbTotalAP As Decimal = 0
            Dim nbTotalEB As Decimal = 0
            Dim nbTotalEL As Decimal = 0

            ' UniqueId is compared exactly and case-sensitively. An identifier matching no branch
            ' leaves every quantity unchanged.
            If (Me.UniqueId = "BCOC_2009_S1") Then
                For Each _art As chf.CdeArticle In cde.Articles
                    If (_art.RangGroupe = 1) Then
                        nbTotalBO += _art.NombreElement
                    End If
                Next

                ' The second pass needs the first to have finished, because every carriage
                ' decision uses the complete total.
                For Each _art As chf.CdeArticle In cde.Articles
                    If (_art.TarifArticle.CodeReference = "PORT_100") Then
                        ' Two carriage tiers split on the group-1 total. 100 gives PORT_100 = 1
                        ' and PORT_100P = 0, 101 gives 0 and 1, and 0 sets both to 0, so an empty
                        ' order carries no carriage line.
                        _art.NombreElement = If((nbTotalBO > 0) And (nbTotalBO <= 100), 1, 0)
                    End If
                    If (_art.TarifArticle.CodeReference = "PORT_100P") Then
                        _art.NombreElement = If(nbTotalBO > 100, 1, 0)
                    End If
                    ' Totals are recalculated before the event is raised, so a listener reads
                    ' totals that already include this article's new quantity.
                    If (_art.TarifArticle.CodeReference = "PORT_100") Or (_art.TarifArticle.CodeReference = "PORT_100P") Then
                        cde.RecalculTotaux()
                        Me.OnRequireArticleMaj(New CdeArticleEventArgs(_art))
                    End If
                Next
            ElseIf (Me.UniqueId = "BCOC_2009_S2") Or (Me.UniqueId = "BCOC_2010_S1") Then
                For Each _art As chf.CdeArticle In cde.Articles
                    If (_art.RangGroupe = 1) Then
                        nbTotalBO += _art.NombreElement
                    End If
                Next

                For Each _art As chf.CdeArticle In cde.Articles
                    If (_art.TarifArticle.CodeReference = "PORT") Then
                        ' The single PORT article is billed once as soon as the group-1 total is
                        ' positive, whatever its size.
                        _art.NombreElement = If(nbTotalBO > 0, 1, 0)
                    End If
                    If (_art.TarifArticle.CodeReference = "PORT") Then
                        cde.RecalculTotaux()
                        Me.OnRequireArticleMaj(New CdeArticleEventArgs(_art))
                    End If
                Next
            ElseIf (Me.UniqueId = "BCOC_2010_S2") Or (Me.UniqueId = "BCOC_2011_S1") Then
                For Each _art As chf.CdeArticle In cde.Articles
                    ' Groups 1 to 4 count unless the article is itself a SUB_ line, so the SUB_
                    ' quantities written below never feed back into this total. Group-7 articles
                    ' whose code starts with BC_I are added as well.
                    If (_art.RangGroupe <= 4) AndAlso Not _art.TarifArticle.CodeReference.StartsWith("SUB_", StringComparison.OrdinalIgnoreCase) Then
                        nbTotalBO += _art.NombreElement
                    End If
                    If (_art.RangGroupe = 7) AndAlso _art.TarifArticle.CodeReference.StartsWith("BC_I", StringComparison.OrdinalIgnoreCase) Then
                        nbTotalBO += _art.NombreElement
                    End If
                    If _art.TarifArticle.CodeReference = "BC_PA_J_EL" Then
                        nbTotalAP += _art.NombreElement
                    End If
                    If _art.TarifArticle.CodeReference = "BC_I2_E" Then
                        nbTotalEB += _art.NombreElement
                    End If
                Next

                For Each _art As chf.CdeArticle In cde.Articles
                    If (_art.TarifArticle.CodeReference = "PORT") Then
                        _art.NombreElement = If(nbTotalBO > 0, 1, 0)
                    End If
                    If (_art.TarifArticle.CodeReference.StartsWith("SUB_", StringComparison.OrdinalIgnoreCase)) Then
                        ' Each SUB_ article receives the combined BC_PA_J_EL and BC_I2_E quantity:
                        ' 3 and 2 give 5, and a zero or negative sum gives 0.
                        _art.NombreElement = If((nbTotalAP + nbTotalEB) > 0, (nbTotalAP + nbTotalEB), 0)
                    End If
                    If (_art.TarifArticle.CodeReference = "PORT") Or (_art.TarifArticle.CodeReference.StartsWith("SUB_", StringComparison.OrdinalIgnoreCase)) Then
                        cde.RecalculTotaux()
                        Me.OnRequireArticleMaj(New CdeArticleEventArgs(_art))
                    End If
                Next
            ElseIf (Me.UniqueId = "BCOC_2011_S2") Or (Me.UniqueId = "BCOC_2012_S1") Or (Me.UniqueId = "BCOC_2012_S2") Or (Me.UniqueId = "BCOC_2013_S1") Then
                For Each _art As chf.CdeArticle In cde.Articles
                    ' This period counts groups 1 and 2 (SUB_ excluded) and group 6. Group-5
                    ' articles starting with BC_TIP_20 count 20 units each, so 3 of them add 60.
                    If ((_art.RangGroupe = 1) Or (_art.RangGroupe = 2)) AndAlso Not _art.TarifArticle.CodeReference.StartsWith("SUB_", StringComparison.OrdinalIgnoreCase) Then
                        nbTotalBO += _art.NombreElement
                    End If
                    If (_art.RangGroupe = 5) AndAlso _art.TarifArticle.CodeReference.StartsWith("BC_TIP_20", StringComparison.OrdinalIgnoreCase) Then
                        nbTotalBO += (_art.NombreElement * 20)
                    End If
                    If (_art.RangGroupe = 6) Then
                        nbTotalBO += _art.NombreElement
                    End If
                    If _art.TarifArticle.CodeReference = "BC_PA_J_EL" Then
                        nbTotalAP += _art.NombreElement
                    End If
                    ' Both BC_PA_J_EL and BC_PAT_I1 feed nbTotalAP, which the SUB_ articles then
                    ' take as their quantity.
                    If _art.TarifArticle.CodeReference = "BC_PAT_I1" Then
                        nbTotalAP += _art.NombreElement
                    End If
                Next

                For Each _art As chf.CdeArticle In cde.Articles
                    If (_art.TarifArticle.CodeReference = "PORT") Then
                        _art.NombreElement = If(nbTotalBO > 0, 1, 0)
                    End If
                    If (_art.TarifArticle.CodeReference.StartsWith("SUB_", StringComparison.OrdinalIgnoreCase)) Then
                        _art.NombreElement = If(nbTotalAP > 0, nbTotalAP, 0)
                    End If
                    If (_art.TarifArticle.CodeReference = "PORT") Or (_art.TarifArticle.CodeReference.StartsWith("SUB_", StringComparison.OrdinalIgnoreCase)) Then
                        cde.RecalculTotaux()
                        Me.OnRequireArticleMaj(New CdeArticleEventArgs(_art))
                    End If
                Next
            ElseIf (Me.UniqueId = "BCOC_ELECTRO_2011") Or (Me.UniqueId = "BCOC_ELECTRO_2012_S1") Or (Me.UniqueId = "BCOC_ELECTRO_2012_S2") Or (Me.UniqueId = "BCOC_ELECTRO_2013_S1") Then
                For Each _art As chf.CdeArticle In cde.Articles
                    If (_art.TarifArticle.CodeReference = "BC_RI_ELEC") Then
                        nbTotalEL += _art.NombreElement
                    End If
                    If _art.TarifArticle.CodeReference = "BC_PAT_ELE" Then
                        nbTotalEL += _art.NombreElement
                    End If
                Next

                For Each _art As chf.CdeArticle In cde.Articles
                    ' Only SUB_ articles are adjusted here, to the sum of the BC_RI_ELEC and
                    ' BC_PAT_ELE quantities. Carriage is left as entered.
                    If (_art.TarifArticle.CodeReference.StartsWith("SUB_", StringComparison.OrdinalIgnoreCase)) Then
                        _art.NombreElement = If(nbTotalEL > 0, nbTotalEL, 0)
                    End If
                    If (_art.TarifArticle.CodeReference.StartsWith("SUB_", StringComparison.OrdinalIgnoreCase)) Then
                        cde.RecalculTotaux()
                        Me.OnRequireArticleMaj(New CdeArticleEventArgs(_art))
                    End If
                Next
            ElseIf (Me.UniqueId = "BCOC_2011_S2_MANUEL") Or (Me.UniqueId = "BCOC_2012_S1_MANUEL") Or (Me.UniqueId = "BCOC_2012_S2_MANUEL") Or (Me.UniqueId = "BCOC_2013_S1_MANUEL") Then
            End If
        End Sub

        Public Overrides Function ValidateCommande(ByVal cde As Lordaren.Facturation.Objets.Commande) As Boolean
            If (cde Is Nothing) Then Throw New ArgumentNullException("cde")

            ' A Tiers that is not a Cheptel bypasses the species check and goes to the base
            ' validation.
            Dim cheptel As chc.Cheptel = TryCast(cde.Tiers, chc.Cheptel)
            If (cheptel IsNot Nothing) Then
                Dim strMessage As String = "Commande - Saisie incomplète [ID: {0}]".ToFormatInvariant(cde.IdCommande)

                Dim prodO As chc.PeriodeProduction = cheptel.GetProductionActive("O")
                Dim prodC As chc.PeriodeProduction = cheptel.GetProductionActive("C")

                If (prodO Is Nothing) And (prodC Is Nothing) Then
                    ' The question's answer is returned as the result, so the base validation runs
                    ' only when an "O" or "C" production is active.
                    Return GallaTor.UI.Core.UserMessage.MessageQuestion(GallaTor.UI.Core.MessageQuestionType.YesNo, strMessage, "Le cheptel qui passe commande n'est pas actif au niveau de l'espèce ovine et caprine." & Environment.NewLine & "Voulez-vous quand-même facturer ce cheptel ?") = GallaTor.UI.Core.UserMessageResponse.Yes
                End If
            End If

            Return MyBase.ValidateCommande(cde)
        End Function

        ''' <summary>
        ''' The invoice is not consulted, so every invoice of this form uses the same edition type.
        ''' </summary>
        Protected Overrides Function LoadAvisPrelevement(fact As Facture) As Type
            Return GetType(Editions.Publipostages.Quarelia.AvisPrelevementAutoOvinCaprin)
        End Function

        Protected Overrides Function LoadRecu(fact As Facture) As Type
            Return GetType(Editions.Publipostages.Quarelia.RecuOvinCaprin)
        End Function

    End Class

End Namespace
