' Recomputes the quantities of the automatic fee lines on an order, then checks the order with the
' user before it is billed. InternalMajArticleSpecifique chooses a rule set by matching the form's
' UniqueId against fixed literals. In most rule sets a first pass over cde.Articles adds up
' quantities by RangGroupe and RangArticle, or by tariff reference, into ComptageMateriel tallies
' or Decimal counters. A later pass writes fee quantities from those totals, so every count is
' final before any fee line is touched. Each rewrite calls cde.RecalculTotaux and then
' OnRequireArticleMaj for that article. ValidateCommande asks its questions before the base
' validation, and the two Load overrides choose the edition types used for this form.
Imports GallaTor
Imports GallaTor.Extensions
Imports Lordaren.Facturation.Editions.Publipostages.GaldeNia
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Objets.ModeleCommande.GaldeNia
Imports Lordaren.Elevage.Objets.Belterex

Namespace Facturation.Objets.ModeleCommande.GaldeNia

    ''' <summary>
    ''' Everything this form does depends on the exact value of UniqueId. An id that matches none of
    ''' the literals in InternalMajArticleSpecifique leaves every article quantity as the user typed
    ''' it.
    ''' </summary>
    Public NotInheritable Class BonIpgOvinsCaprinsGaldeNia
        Inherits ElevageGaldeNiaBonCommande

        ''' <summary>
        ''' Holds two running totals, markers and accessories, for one group of lines. The operators
        ''' return new instances, so adding several tallies into one expression does not change any
        ''' of them.
        ''' </summary>
        Private Class ComptageMateriel

            Public Sub New()

                ' Nombre de repères
                Me.NbReperes = 0

                ' Nombre d'accessoires
                Me.NbAccessoires = 0

            End Sub

            ''' <summary>
            ''' Copy constructor. A Nothing source leaves both totals at zero, so Nothing + x gives
            ''' a copy of x and Nothing - x gives x negated.
            ''' </summary>
            Public Sub New(c As ComptageMateriel)

                If c IsNot Nothing Then

                    ' Nombre de repères
                    Me.NbReperes = c.NbReperes

                    ' Nombre d'accessoires
                    Me.NbAccessoires = c.NbAccessoires

                End If

            End Sub

            ' Nombre de repères
            Public Property NbReperes As Decimal

            ' Nombre d'accessoires
            Public Property NbAccessoires As Decimal

            ' Nombre d'articles (repères + accessoires)
            Public ReadOnly Property NbArticles As Decimal
                Get
                    ' Total used by the fee rules that only need "anything at all". For example, 2
                    ' markers and 3 accessories give 5.
                    Return Me.NbReperes + Me.NbAccessoires
                End Get
            End Property

            ' S'il n'y a pas de repères et qu'il y a que des accessoires
            Public ReadOnly Property HasOnlyAccessoires As Boolean
                Get
                    ' True only when markers are exactly 0 and accessories are positive. (0, 3)
                    ' gives True, (2, 3) gives False and (0, 0) gives False. A negative marker
                    ' count left by Subtract also gives False. And evaluates both sides, which is
                    ' harmless here.
                    Return Me.NbReperes = 0 And Me.NbAccessoires > 0
                End Get
            End Property

            ''' <summary>
            ''' Changes this instance in place. A Nothing argument leaves it unchanged.
            ''' </summary>
            Public Sub Add(c As ComptageMateriel)

                If c IsNot Nothing Then
                    Me.NbReperes += c.NbReperes
                    Me.NbAccessoires += c.NbAccessoires
                End If

            End Sub

            ''' <summary>
            ''' Changes this instance in place without any floor at zero, so the totals can go
            ''' negative.
            ''' </summary>
            Public Sub Subtract(c As ComptageMateriel)

                If c IsNot Nothing Then
                    Me.NbReperes -= c.NbReperes
                    Me.NbAccessoires -= c.NbAccessoires
                End If

            End Sub

            ''' <summary>
            ''' Copies c1 before adding, so neither operand changes. For example, (2, 1) + (0, 3)
            ''' gives a new (2, 4).
            ''' </summary>
            Public Shared Operator +(c1 As ComptageMateriel, c2 As ComptageMateriel) As ComptageMateriel

                Dim c = New ComptageMateriel(c1)
                c.Add(c2)
                Return c

            End Operator

            ''' <summary>
            ''' Copies c1 before subtracting, so neither operand changes. For example, (2, 4) - (0,
            ''' 3) gives a new (2, 1).
            ''' </summary>
            Public Shared Operator -(c1 As ComptageMateriel, c2 As ComptageMateriel) As ComptageMateriel

                Dim c = New ComptageMateriel(c1)
                c.Subtract(c2)
                Return c

            End Operator

        End Class

        ''' <summary>
        ''' The bon is handed unchanged to the base form, which holds it.
        ''' </summary>
        Public Sub New(bon As BonCommande)

            MyBase.New(bon)

        End Sub

        ''' <summary>
        ''' Every branch follows the same pattern: tally the quantities first, then overwrite the
        ''' fee lines from the tallies. When a fee quantity changes, totals are recalculated and
        ''' listeners are told. Each later pass reads counts that earlier passes have already
        ''' finished.
        ''' </summary>
        Protected Overrides Sub InternalMajArticleSpecifique(cde As Commande)

            ' A Nothing order is rejected before any branch reads cde.Articles.
            If cde Is Nothing Then Throw New ArgumentNullException("cde")

            ' FRAIS GESTION DOSSIER =================================================================================================================

            ' Ajouter une ligne FRAIS GESTION DOSSIER S'il y a au moins un repère

            Dim isUrgent As Boolean = Me.UniqueId.EndsWith("URGENT", StringComparison.OrdinalIgnoreCase)
            ' Reset to False for each article in a rewrite pass, so only an article whose quantity
            ' really changed triggers a recalculation.
            Dim recalcTots As Boolean
            ' Keeps the quantity from before the rewrite, so the new value can be compared with
            ' the old one.
            Dim nvalArt As Decimal

            ' Counter used only by the forms from the 2013 branches. It starts at 0 because the
            ' counting loops only add to it.
            Dim codeNbElement = 0D
            Dim hasNbArticle As Boolean
            ' Counter used only by the forms from the 2014 to 2017 S branches. It is the quantity
            ' written into SUP_COM_UR on their urgent variants.
            Dim nbElementArt = 0D
            Dim codeNbElementElec = 0D
            Dim codeNbElementElectro = 0D

            ' Four counters used only by the 2017 to 2019 AO branch: material, urgent,
            ' identification and port.
            Dim nbRepMateriel = 0D
            Dim nbRepUrgent = 0D
            Dim nbRepIdent = 0D
            Dim nbRepPort = 0D

            ' Tallies for the 2020 and later branches. Each branch fills only its own subset of
            ' these, and any tally a branch does not fill stays at zero.
            Dim reperesFrais = New BonIpgOvinsCaprinsGaldeNia.ComptageMateriel
            Dim acceFrais = New BonIpgOvinsCaprinsGaldeNia.ComptageMateriel
            Dim acceFraisPorUr = New BonIpgOvinsCaprinsGaldeNia.ComptageMateriel
            Dim reperesPorUr = New BonIpgOvinsCaprinsGaldeNia.ComptageMateriel
            Dim reperesFraisUrgent = New BonIpgOvinsCaprinsGaldeNia.ComptageMateriel
            Dim reperesPor = New BonIpgOvinsCaprinsGaldeNia.ComptageMateriel
            Dim acceFraisPor = New BonIpgOvinsCaprinsGaldeNia.ComptageMateriel

            ' Matches the whole id, so each urgent variant needs its own literal in the Case list.
            Select Case Me.UniqueId

                ' The first pass counts the 2025 and 2026 forms into three tallies: groups 1 and
                ' 2, groups 4 to 6 for urgent, and group 8 for port.
                Case "BCOC_2025_AO", "BCOC_2025_AO_URGENT", "BCOC_2026_AO", "BCOC_2026_AO_URGENT"

                    ' In group 1, rank 1 counts double. For example, 3 units at rank 1 and 2 units
                    ' at rank 2 give 3*2 + 2 = 8 markers.
                    For Each art In cde.Articles

                        If art.RangGroupe = 1 Then _
                            reperesFrais.NbReperes += If(art.RangArticle = 1, art.NombreElement * 2, art.NombreElement)

                        ' Every unit in group 2 counts as an accessory in the same tally as group
                        ' 1, which is what HasOnlyAccessoires checks later.
                        If art.RangGroupe = 2 Then _
                            reperesFrais.NbAccessoires += art.NombreElement

                        ' In group 4, rank 1 counts double, ranks 2 to 5 count single and rank 6
                        ' counts as an accessory. Ranks above 6 are not counted.
                        If art.RangGroupe = 4 Then
                            If art.RangArticle = 1 Then
                                reperesFraisUrgent.NbReperes += art.NombreElement * 2
                            ElseIf art.RangArticle <= 5 Then
                                reperesFraisUrgent.NbReperes += art.NombreElement
                            ElseIf art.RangArticle = 6 Then
                                reperesFraisUrgent.NbAccessoires += art.NombreElement
                            End If
                        End If

                        ' In group 5, rank 1 counts double, ranks 2 to 6 count single and every
                        ' rank from 7 up counts as an accessory.
                        If art.RangGroupe = 5 Then
                            If art.RangArticle = 1 Then
                                reperesFraisUrgent.NbReperes += art.NombreElement * 2
                            ElseIf art.RangArticle <= 6 Then
                                reperesFraisUrgent.NbReperes += art.NombreElement
                            ElseIf art.RangArticle >= 7 Then
                                reperesFraisUrgent.NbAccessoires += art.NombreElement
                            End If
                        End If

                        ' In group 6, only rank 1 counts as a marker, and at single weight. Every
                        ' other rank counts as an accessory.
                        If art.RangGroupe = 6 Then
                            If art.RangArticle = 1 Then
                                reperesFraisUrgent.NbReperes += art.NombreElement
                            Else
                                reperesFraisUrgent.NbAccessoires += art.NombreElement
                            End If
                        End If

                        ' In the port group, ranks 1 and 2 both count double, ranks 3 to 6 count
                        ' single and ranks 7 and up count as accessories. For example, 1 unit at
                        ' rank 2 plus 4 units at rank 5 give 6 markers.
                        If art.RangGroupe = 8 Then 'frais de port
                            If art.RangArticle <= 2 Then
                                reperesPor.NbReperes += art.NombreElement * 2
                            ElseIf art.RangArticle <= 6 Then
                                reperesPor.NbReperes += art.NombreElement
                            ElseIf art.RangArticle >= 7 Then
                                reperesPor.NbAccessoires += art.NombreElement
                            End If
                        End If

                    Next

                    ' The rewrite pass runs only after the counting loop above has finished, so
                    ' every fee quantity below is based on complete totals.
                    For Each art In cde.Articles

                        recalcTots = False

                        Select Case art.TarifArticle.CodeCatRefComplet
                            ' The quantity is the full marker count from group 1, for example 8 in
                            ' the example above, not a 0 or 1 flag.
                            Case "MOCCHSUP_URGENT"
                                nvalArt = art.NombreElement
                                art.NombreElement = reperesFrais.NbReperes
                                recalcTots = art.NombreElement <> nvalArt
                            ' Set to 1 for a marker count from 1 to 32 inclusive. A count of 32
                            ' gives 1 here and 0 on MOCCHPORT_33_P. A count of 0 gives 0 on both
                            ' lines.
                            Case "MOCCHPORT_1_32"
                                nvalArt = art.NombreElement
                                art.NombreElement = If(reperesFrais.NbReperes > 0 And reperesFrais.NbReperes <= 32, 1, 0)
                                recalcTots = art.NombreElement <> nvalArt
                            ' Takes over from MOCCHPORT_1_32 from 33 markers upward, so a count of
                            ' 33 gives 1 here and 0 there.
                            Case "MOCCHPORT_33_P"
                                nvalArt = art.NombreElement
                                art.NombreElement = If(reperesFrais.NbReperes >= 33, 1, 0)
                                recalcTots = art.NombreElement <> nvalArt
                            ' Set to 1 only when groups 1 and 2 together hold accessories and no
                            ' markers.
                            Case "MOCCHPORT_ACC_A" 'frais port 1ère catégorie   COCCHPORT_ACC_A
                                nvalArt = art.NombreElement
                                art.NombreElement = If(reperesFrais.HasOnlyAccessoires, 1, 0)
                                recalcTots = art.NombreElement <> nvalArt
                            Case "MOCCHPORT_AXA_A"
                                nvalArt = art.NombreElement
                                art.NombreElement = If(acceFraisPorUr.NbArticles > 0, 1, 0)
                                recalcTots = art.NombreElement <> nvalArt
                            Case "MOCCHAXA_SUP_UR"
                                nvalArt = art.NombreElement
                                art.NombreElement = acceFraisPorUr.NbReperes
                                recalcTots = art.NombreElement <> nvalArt
                            ' This line and MOCDAF_PORT_URG use the same test: 1 as soon as groups
                            ' 4 to 6 have produced any marker.
                            Case "MOCDAFRAIS_PORT" 'prestation frais de port
                                nvalArt = art.NombreElement
                                art.NombreElement = If(reperesFraisUrgent.NbReperes > 0, 1, 0)
                                recalcTots = art.NombreElement <> nvalArt
                            Case "MOCDAF_PORT_URG"
                                nvalArt = art.NombreElement
                                art.NombreElement = If(reperesFraisUrgent.NbReperes > 0, 1, 0)
                                recalcTots = art.NombreElement <> nvalArt
                            ' Set to 1 only when groups 4 to 6 gave accessories and no marker, so
                            ' it is never 1 together with the two lines above.
                            Case "MOCDAF_PORT_ACC" 'prestation frais de port
                                nvalArt = art.NombreElement
                                art.NombreElement = If(reperesFraisUrgent.HasOnlyAccessoires, 1, 0)
                                recalcTots = art.NombreElement <> nvalArt
                            ' This line and MOCREPORT_FT_UR are both 1 as soon as the port group
                            ' holds any unit, whether marker or accessory.
                            Case "MOCREPORT_FT"
                                nvalArt = art.NombreElement
                                art.NombreElement = If(reperesPor.NbArticles > 0, 1, 0)
                                recalcTots = art.NombreElement <> nvalArt
                            Case "MOCREPORT_FT_UR"
                                nvalArt = art.NombreElement
                                art.NombreElement = If(reperesPor.NbArticles > 0, 1, 0)
                                recalcTots = art.NombreElement <> nvalArt
                        End Select

                        ' This check sits outside the Select, so it runs on every article. The +
                        ' operators build a fresh sum each time and leave the tallies unchanged.
                        ' For example, empty group 1 and 2 tallies plus 2 urgent accessories give
                        ' NbArticles 2, so the quantity is 1.
                        If art.TarifArticle.CodeCatRefComplet = "IPGOCFRAIS_GEST" Then 'frais de dossier
                            nvalArt = art.NombreElement
                            art.NombreElement = If((reperesFrais + acceFraisPorUr + reperesFraisUrgent + reperesPor).NbArticles > 0, 1, 0)
                            recalcTots = art.NombreElement <> nvalArt
                        End If

                        ' Totals are recalculated once per changed article, and the event hands
                        ' that article out so the screen can refresh it. Articles that did not
                        ' change raise nothing.
                        If recalcTots Then
                            cde.RecalculTotaux()
                            Me.OnRequireArticleMaj(New CdeArticleEventArgs(art))
                        End If

                    Next

                ' Same fee codes as 2025 and 2026, but group 4 is counted into its own tally,
                ' groups 5 to 7 go into the urgent tally and port moves to group 9.
                Case "BCOC_2024_AO", "BCOC_2024_AO_URGENT"

                    For Each art In cde.Articles

                        If art.RangGroupe = 1 Then _
                            reperesFrais.NbReperes += If(art.RangArticle = 1, art.NombreElement * 2, art.NombreElement)

                        If art.RangGroupe = 2 Then _
                            reperesFrais.NbAccessoires += art.NombreElement

                        ' In group 4, rank 1 counts double and ranks 2 to 5 count single. Ranks 6
                        ' and 7 count as accessories, and ranks from 8 up are not counted.
                        If art.RangGroupe = 4 Then
                            If art.RangArticle = 1 Then
                                acceFraisPorUr.NbReperes += art.NombreElement * 2
                            ElseIf art.RangArticle <= 5 Then
                                acceFraisPorUr.NbReperes += art.NombreElement
                            ElseIf art.RangArticle = 6 Or art.RangArticle = 7 Then
                                acceFraisPorUr.NbAccessoires += art.NombreElement
                            End If
                        End If

                        ' In group 5, rank 6 is the only accessory rank. Ranks from 7 up are not
                        ' counted at all.
                        If art.RangGroupe = 5 Then
                            If art.RangArticle = 1 Then
                                reperesFraisUrgent.NbReperes += art.NombreElement * 2
                            ElseIf art.RangArticle <= 5 Then
                                reperesFraisUrgent.NbReperes += art.NombreElement
                            ElseIf art.RangArticle = 6 Then
                                reperesFraisUrgent.NbAccessoires += art.NombreElement
                            End If
                        End If

                        ' In group 6, rank 1 counts double, ranks 2 to 6 count single and ranks
                        ' from 7 up count as accessories.
                        If art.RangGroupe = 6 Then
                            If art.RangArticle = 1 Then
                                reperesFraisUrgent.NbReperes += art.NombreElement * 2
                            ElseIf art.RangArticle <= 6 Then
                                reperesFraisUrgent.NbReperes += art.NombreElement
                            ElseIf art.RangArticle >= 7 Then
                                reperesFraisUrgent.NbAccessoires += art.NombreElement
                            End If
                        End If

                        ' In group 7, rank 1 counts single and every other rank counts as an
                        ' accessory.
                        If art.RangGroupe = 7 Then
                            If art.RangArticle = 1 Then
                                reperesFraisUrgent.NbReperes += art.NombreElement
                            Else
                                reperesFraisUrgent.NbAccessoires += art.NombreElement
                            End If
                        End If

                        ' The port group is weighted as in the 2025 rules: ranks 1 and 2 double, 3
                        ' to 6 single, 7 and up accessories.
                        If art.RangGroupe = 9 Then 'frais de port
                            If art.RangArticle <= 2 Then
                                reperesPor.NbReperes += art.NombreElement * 2
                            ElseIf art.RangArticle <= 6 Then
                                reperesPor.NbReperes += art.NombreElement
                            ElseIf art.RangArticle >= 7 Then
                                reperesPor.NbAccessoires += art.NombreElement
                            End If
                        End If

                    Next

                    ' Rewrite pass. The thresholds and codes are the same as in the 2025 branch,
                    ' and here group 4 feeds the two AXA lines.
                    For Each art In cde.Articles

                        recalcTots = False

                        Select Case art.TarifArticle.CodeCatRefComplet
                            Case "MOCCHSUP_URGENT"
                                nvalArt = art.NombreElement
                                art.NombreElement = reperesFrais.NbReperes
                                recalcTots = art.NombreElement <> nvalArt
                            Case "MOCCHPORT_1_32"
                                nvalArt = art.NombreElement
                                art.NombreElement = If(reperesFrais.NbReperes > 0 And reperesFrais.NbReperes <= 32, 1, 0)
                                recalcTots = art.NombreElement <> nvalArt
                            Case "MOCCHPORT_33_P"
                                nvalArt = art.NombreElement
                                art.NombreElement = If(reperesFrais.NbReperes >= 33, 1, 0)
                                recalcTots = art.NombreElement <> nvalArt
                            Case "MOCCHPORT_ACC_A" 'frais port 1ère catégorie   COCCHPORT_ACC_A
                                nvalArt = art.NombreElement
                                art.NombreElement = If(reperesFrais.HasOnlyAccessoires, 1, 0)
                                recalcTots = art.NombreElement <> nvalArt
                            ' Set to 1 when group 4 gave anything, even accessories alone.
                            Case "MOCCHPORT_AXA_A"
                                nvalArt = art.NombreElement
                                art.NombreElement = If(acceFraisPorUr.NbArticles > 0, 1, 0)
                                recalcTots = art.NombreElement <> nvalArt
                            ' The quantity is group 4's marker count. For example, 2 units at rank
                            ' 1 plus 1 unit at rank 3 give 5.
                            Case "MOCCHAXA_SUP_UR"
                                nvalArt = art.NombreElement
                                art.NombreElement = acceFraisPorUr.NbReperes
                                recalcTots = art.NombreElement <> nvalArt
                            Case "MOCDAFRAIS_PORT" 'prestation frais de port
                                nvalArt = art.NombreElement
                                art.NombreElement = If(reperesFraisUrgent.NbReperes > 0, 1, 0)
                                recalcTots = art.NombreElement <> nvalArt
                            Case "MOCDAF_PORT_URG"
                                nvalArt = art.NombreElement
                                art.NombreElement = If(reperesFraisUrgent.NbReperes > 0, 1, 0)
                                recalcTots = art.NombreElement <> nvalArt
                            Case "MOCDAF_PORT_ACC" 'prestation frais de port
                                nvalArt = art.NombreElement
                                art.NombreElement = If(reperesFraisUrgent.HasOnlyAccessoires, 1, 0)
                                recalcTots = art.NombreElement <> nvalArt
                            Case "MOCREPORT_FT"
                                nvalArt = art.NombreElement
                                art.NombreElement = If(reperesPor.NbArticles > 0, 1, 0)
                                recalcTots = art.NombreElement <> nvalArt
                            Case "MOCREPORT_FT_UR"
                                nvalArt = art.NombreElement
                                art.NombreElement = If(reperesPor.NbArticles > 0, 1, 0)
                                recalcTots = art.NombreElement <> nvalArt
                        End Select

                        ' The file fee is 1 when any of the four tallies holds a unit, including
                        ' group 4's.
                        If art.TarifArticle.CodeCatRefComplet = "IPGOCFRAIS_GEST" Then 'frais de dossier
                            nvalArt = art.NombreElement
                            art.NombreElement = If((reperesFrais + acceFraisPorUr + reperesFraisUrgent + reperesPor).NbArticles > 0, 1, 0)
                            recalcTots = art.NombreElement <> nvalArt
                        End If

                        If recalcTots Then
                            cde.RecalculTotaux()
                            Me.OnRequireArticleMaj(New CdeArticleEventArgs(art))
                        End If

                    Next

                ' The 2020 to 2023 forms use other tallies. Groups 1 and 2 go to acceFrais, group
                ' 4 to reperesPorUr, groups 5 and 6 to the urgent tally, and groups 8 and 9
                ' together to acceFraisPor.
                Case "BCOC_2020_AO", "BCOC_2020_AO_URGENT", "BCOC_2021_AO", "BCOC_2021_AO_URGENT", "BCOC_2022_AO", "BCOC_2022_AO_URGENT", "BCOC_2023_AO", "BCOC_2023_AO_URGENT"

                    For Each art In cde.Articles

                        ' In group 1, rank 1 counts double, as in the later forms.
                        If art.RangGroupe = 1 Then _
                            acceFrais.NbReperes += If(art.RangArticle = 1, art.NombreElement * 2, art.NombreElement)

                        If art.RangGroupe = 2 Then _
                            acceFrais.NbAccessoires += art.NombreElement

                        ' In group 4, rank 1 counts double, ranks 2 to 5 single and ranks 6 and 7
                        ' as accessories.
                        If art.RangGroupe = 4 Then
                            If art.RangArticle = 1 Then
                                reperesPorUr.NbReperes += art.NombreElement * 2
                            ElseIf art.RangArticle <= 5 Then
                                reperesPorUr.NbReperes += art.NombreElement
                            ElseIf art.RangArticle = 6 Or art.RangArticle = 7 Then
                                reperesPorUr.NbAccessoires += art.NombreElement
                            End If
                        End If

                        ' In group 5, rank 6 is the only accessory rank, and ranks from 7 up are
                        ' not counted.
                        If art.RangGroupe = 5 Then
                            If art.RangArticle = 1 Then
                                reperesFraisUrgent.NbReperes += art.NombreElement * 2
                            ElseIf art.RangArticle <= 5 Then
                                reperesFraisUrgent.NbReperes += art.NombreElement
                            ElseIf art.RangArticle = 6 Then
                                reperesFraisUrgent.NbAccessoires += art.NombreElement
                            End If
                        End If

                        ' In group 6, rank 1 counts double, ranks 2 to 6 single and ranks from 7
                        ' up as accessories.
                        If art.RangGroupe = 6 Then
                            If art.RangArticle = 1 Then
                                reperesFraisUrgent.NbReperes += art.NombreElement * 2
                            ElseIf art.RangArticle <= 6 Then
                                reperesFraisUrgent.NbReperes += art.NombreElement
                            ElseIf art.RangArticle >= 7 Then
                                reperesFraisUrgent.NbAccessoires += art.NombreElement
                            End If
                        End If

                        ' Group 8 and group 9 add into the same port tally. In group 8, rank 1
                        ' counts single and every other rank counts as an accessory.
                        If art.RangGroupe = 8 Then 'frais de port
                            If art.RangArticle = 1 Then
                                acceFraisPor.NbReperes += art.NombreElement
                            Else
                                acceFraisPor.NbAccessoires += art.NombreElement
                            End If
                        End If

                        ' Group 9 adds to the same tally, with ranks 1 and 2 double, 3 to 6 single
                        ' and 7 and up as accessories.
                        If art.RangGroupe = 9 Then 'frais de port
                            If art.RangArticle <= 2 Then
                                acceFraisPor.NbReperes += art.NombreElement * 2
                            ElseIf art.RangArticle <= 6 Then
                                acceFraisPor.NbReperes += art.NombreElement
                            ElseIf art.RangArticle >= 7 Then
                                acceFraisPor.NbAccessoires += art.NombreElement
                            End If
                        End If

                    Next

                    ' Rewrite pass for the 2020 to 2023 forms. The port thresholds here are 38 and
                    ' 39 instead of 32 and 33.
                    For Each art In cde.Articles

                        recalcTots = False

                        Select Case art.TarifArticle.CodeCatRefComplet
                            ' The quantity is the marker count from group 1, not a flag.
                            Case "MOCCHSUP_URGENT" 'supplément urgent chèvre    OCCHREPORT_URGEN
                                nvalArt = art.NombreElement
                                art.NombreElement = acceFrais.NbReperes
                                recalcTots = art.NombreElement <> nvalArt
                            ' Set to 1 for 1 to 38 markers. A count of 38 gives 1 here, and 39
                            ' moves the 1 to MOCCHPORT_39_P.
                            Case "MOCCHPORT_1_38"
                                nvalArt = art.NombreElement
                                art.NombreElement = If(acceFrais.NbReperes > 0 And acceFrais.NbReperes <= 38, 1, 0)
                                recalcTots = art.NombreElement <> nvalArt
                            Case "MOCCHPORT_39_P"
                                nvalArt = art.NombreElement
                                art.NombreElement = If(acceFrais.NbReperes >= 39, 1, 0)
                                recalcTots = art.NombreElement <> nvalArt
                            ' Set to 1 only when groups 1 and 2 hold accessories and no markers.
                            Case "MOCCHPORT_ACCES"
                                nvalArt = art.NombreElement
                                art.NombreElement = If(acceFrais.HasOnlyAccessoires, 1, 0)
                                recalcTots = art.NombreElement <> nvalArt
                            ' This line and MOCCHPORT_AXA_U test only group 4's markers, so
                            ' accessories alone in group 4 leave both at 0.
                            Case "MOCCHPORT_AXA"
                                nvalArt = art.NombreElement
                                art.NombreElement = If(reperesPorUr.NbReperes > 0, 1, 0)
                                recalcTots = art.NombreElement <> nvalArt
                            Case "MOCCHPORT_AXA_U"
                                nvalArt = art.NombreElement
                                art.NombreElement = If(reperesPorUr.NbReperes > 0, 1, 0)
                                recalcTots = art.NombreElement <> nvalArt
                            ' The two following lines depend only on markers in groups 5 and 6.
                            ' MOCDAF_PORT_ACC covers the case with accessories only.
                            Case "MOCDAFRAIS_PORT" 'prestation frais de port
                                nvalArt = art.NombreElement
                                art.NombreElement = If(reperesFraisUrgent.NbReperes > 0, 1, 0)
                                recalcTots = art.NombreElement <> nvalArt
                            Case "MOCDAF_PORT_URG"
                                nvalArt = art.NombreElement
                                art.NombreElement = If(reperesFraisUrgent.NbReperes > 0, 1, 0)
                                recalcTots = art.NombreElement <> nvalArt
                            Case "MOCDAF_PORT_ACC" 'prestation frais de port
                                nvalArt = art.NombreElement
                                art.NombreElement = If(reperesFraisUrgent.HasOnlyAccessoires, 1, 0)
                                recalcTots = art.NombreElement <> nvalArt
                            ' This line and MOCREPORT_URGEN are 1 as soon as group 8 or group 9
                            ' holds any unit.
                            Case "MOCREPORT"
                                nvalArt = art.NombreElement
                                art.NombreElement = If(acceFraisPor.NbArticles > 0, 1, 0)
                                recalcTots = art.NombreElement <> nvalArt
                            Case "MOCREPORT_URGEN"
                                nvalArt = art.NombreElement
                                art.NombreElement = If(acceFraisPor.NbArticles > 0, 1, 0)
                                recalcTots = art.NombreElement <> nvalArt
                        End Select

                        If art.TarifArticle.CodeCatRefComplet = "IPGOCFRAIS_GEST" Then 'frais de dossier
                            nvalArt = art.NombreElement
                            ' Same rule as in the later forms, applied to this branch's four
                            ' tallies.
                            art.NombreElement = If((acceFrais + reperesPorUr + reperesFraisUrgent + acceFraisPor).NbArticles > 0, 1, 0)
                            recalcTots = art.NombreElement <> nvalArt
                        End If

                        If recalcTots Then
                            cde.RecalculTotaux()
                            Me.OnRequireArticleMaj(New CdeArticleEventArgs(art))
                        End If

                    Next

                ' The 2017 to 2019 forms use plain counters instead of tallies. One material count
                ' can feed several counters. nbRepUrgent takes groups 1 and 3 but not group 2.
                Case "BCOC_2017_AO", "BCOC_2017_AO_URGENT", "BCOC_2018_AO", "BCOC_2018_AO_URGENT", "BCOC_2019_AO", "BCOC_2019_AO_URGENT"
                    'Frais de Port -> EtnPor

                    For Each art In cde.Articles

                        ' Rank 1 in group 1 counts double in both counters. For example, 2 units
                        ' at rank 1 add 4 to nbRepMateriel and 4 to nbRepUrgent.
                        If art.RangGroupe = 1 Then
                            If art.RangArticle = 1 Then
                                nbRepMateriel += art.NombreElement * 2
                                nbRepUrgent += art.NombreElement * 2
                            Else
                                nbRepMateriel += art.NombreElement
                                nbRepUrgent += art.NombreElement
                            End If
                        End If

                        ' Group 2 adds to the material count only, so it never raises the urgent
                        ' supplement.
                        If art.RangGroupe = 2 Then nbRepMateriel += art.NombreElement

                        If art.RangGroupe = 3 Then
                            nbRepMateriel += art.NombreElement
                            nbRepUrgent += art.NombreElement
                        End If

                        ' Identification lines count double at rank 1 and single otherwise.
                        If art.RangGroupe = 5 Then ' Identification
                            nbRepIdent += If(art.RangArticle = 1, art.NombreElement * 2, art.NombreElement)
                        End If

                        If art.RangGroupe = 6 Then ' Frais de documents
                            nbRepIdent += art.NombreElement
                        End If

                        ' In group 8, rank 1 counts double.
                        If art.RangGroupe = 8 Then ' Frais de port
                            nbRepPort += If(art.RangArticle = 1, art.NombreElement * 2, art.NombreElement)
                        End If

                        ' In group 9, it is rank 2 that counts double, not rank 1.
                        If art.RangGroupe = 9 Then ' Frais de port
                            nbRepPort += If(art.RangArticle = 2, art.NombreElement * 2, art.NombreElement)
                        End If

                        If art.RangGroupe = 10 Then ' Frais de port
                            nbRepPort += art.NombreElement
                        End If

                    Next

                    ' Rewrite pass. Which port line is kept up to date depends on whether the id
                    ' ends with URGENT.
                    For Each art In cde.Articles

                        recalcTots = False

                        ' On urgent forms, an article without a tariff is skipped entirely,
                        ' including the checks after the If block.
                        If UniqueId.EndsWith("URGENT", StringComparison.OrdinalIgnoreCase) Then

                            If Not art.HasTarifArticle Then
                                Continue For
                            End If

                            ' The urgent supplement takes the full urgent count. For example, 2
                            ' units at rank 1 of group 1 plus 3 in group 3 give 7.
                            If art.TarifArticle.CodeCatRefComplet = "MOCCHSUP_URGENT" Then
                                nvalArt = art.NombreElement
                                art.NombreElement = nbRepUrgent
                                recalcTots = art.NombreElement <> nvalArt
                            End If

                            ' Urgent forms keep MOCROFR_PORT_UR up to date, and other forms keep
                            ' MOCROFRAIS_PORT, both from the same port count.
                            If art.TarifArticle.CodeCatRefComplet = "MOCROFR_PORT_UR" Then 'EtnPor
                                nvalArt = art.NombreElement
                                art.NombreElement = If(nbRepPort > 0, 1, 0)
                                recalcTots = art.NombreElement <> nvalArt
                            End If

                        Else

                            If art.TarifArticle.CodeCatRefComplet = "MOCROFRAIS_PORT" Then 'EtnPor
                                nvalArt = art.NombreElement
                                art.NombreElement = If(nbRepPort > 0, 1, 0)
                                recalcTots = art.NombreElement <> nvalArt
                            End If

                        End If

                        ' Set to 1 when groups 1 to 3 hold any material.
                        If art.TarifArticle.CodeCatRefComplet = "MOCCHFRAIS_PORT" Then
                            nvalArt = art.NombreElement
                            art.NombreElement = If(nbRepMateriel > 0, 1, 0)
                            recalcTots = art.NombreElement <> nvalArt
                        End If

                        ' Set to 1 when groups 5 or 6 hold any unit.
                        If art.TarifArticle.CodeCatRefComplet = "MOCDAFRAIS_PORT" Then
                            nvalArt = art.NombreElement
                            art.NombreElement = If(nbRepIdent > 0, 1, 0)
                            recalcTots = art.NombreElement <> nvalArt
                        End If

                        ' nbRepUrgent is not part of this sum, because everything it counts is
                        ' already in nbRepMateriel.
                        If art.TarifArticle.CodeCatRefComplet = "IPGOCFRAIS_GEST" Then 'frais de dossier
                            nvalArt = art.NombreElement
                            art.NombreElement = If((nbRepMateriel + nbRepIdent + nbRepPort) > 0, 1, 0)
                            recalcTots = art.NombreElement <> nvalArt
                        End If

                        ' As in the other branches, only a changed quantity triggers a
                        ' recalculation and the event.
                        If recalcTots Then
                            cde.RecalculTotaux()
                            Me.OnRequireArticleMaj(New CdeArticleEventArgs(art))
                        End If

                    Next

                ' These forms count by tariff reference, not by tally. Group 1 counts double, and
                ' one unit in group 6 whose reference starts with BC_TIP_20 counts as 20. For
                ' example, 2 units in group 1 plus 1 such unit give 4 + 20 = 24.
                Case "BCOC_2014_S2F", "BCOC_2014_S2F_URGENT", "BCOC_2015_S1", "BCOC_2015_S1_URGENT", "BCOC_2015_S2", "BCOC_2015_S2_URGENT", "BCOC_2016_S1", "BCOC_2016_S1_URGENT", "BCOC_2016_S2", "BCOC_2016_S2_URGENT", "BCOC_2017_S1", "BCOC_2017_S1_URGENT"

                    For Each art In cde.Articles

                        If art.RangGroupe = 1 Then _
                            nbElementArt += art.NombreElement * 2

                        If art.RangGroupe = 2 Then _
                            nbElementArt += art.NombreElement

                        If art.RangGroupe = 6 AndAlso
                       art.TarifArticle.CodeReference.StartsWith("BC_TIP_20", StringComparison.OrdinalIgnoreCase) Then _
                        nbElementArt += art.NombreElement * 20

                        ' In group 7, only references containing "BS" are counted. This Contains
                        ' is case-sensitive, unlike the StartsWith check above.
                        If art.RangGroupe = 7 AndAlso
                       art.TarifArticle.CodeReference.Contains("BS") Then _
                        nbElementArt += art.NombreElement

                        If art.RangGroupe = 8 Then _
                        nbElementArt += art.NombreElement

                        If art.RangGroupe = 9 Then _
                        nbElementArt += art.NombreElement

                    Next

                    ' Set to True by any article with a tariff and a nonzero quantity whose
                    ' reference is not in the list. The fee lines themselves are on that list, so
                    ' a PORT line already at 1 cannot keep itself at 1.
                    hasNbArticle = False

                    For Each art In cde.Articles

                        If art.NombreElement <> 0 AndAlso art.HasTarifArticle Then

                            Select Case art.TarifArticle.CodeReference

                                Case "OC_CARN_A4", "PORT", "SUP_COM_UR"

                                Case Else

                                    hasNbArticle = True

                            End Select

                        End If

                    Next

                    ' There is no check for a change here. Every SUP_COM_UR and PORT line triggers
                    ' RecalculTotaux and the event on each call, even when its quantity stays the
                    ' same.
                    For Each art In cde.Articles

                        ' Only urgent ids update SUP_COM_UR. On other forms its quantity is left
                        ' as it is.
                        If UniqueId.EndsWith("URGENT", StringComparison.OrdinalIgnoreCase) Then

                            If Not art.HasTarifArticle Then
                                Continue For
                            End If

                            If art.TarifArticle.CodeReference = "SUP_COM_UR" Then
                                art.NombreElement = nbElementArt
                            End If

                            If art.TarifArticle.CodeReference = "SUP_COM_UR" Then
                                cde.RecalculTotaux()
                                Me.OnRequireArticleMaj(New CdeArticleEventArgs(art))
                            End If

                        End If

                        ' PORT becomes 1 as soon as any ordinary article has a quantity, and 0
                        ' otherwise.
                        If art.TarifArticle.CodeReference = "PORT" Then
                            art.NombreElement = If(hasNbArticle, 1, 0)
                        End If

                        If art.TarifArticle.CodeReference = "PORT" Then
                            cde.RecalculTotaux()
                            Me.OnRequireArticleMaj(New CdeArticleEventArgs(art))
                        End If

                    Next

                ' Like the previous branch, but only articles with a tariff are counted. Group 7
                ' counts without the "BS" filter, and group 9 is not counted.
                Case "BCOC_2014_S2", "BCOC_2014_S2_URGENT"

                    For Each art In cde.Articles

                        If art.HasTarifArticle Then

                            If art.RangGroupe = 1 Then _
                                nbElementArt += art.NombreElement * 2

                            If art.RangGroupe = 2 Then _
                                nbElementArt += art.NombreElement

                            If art.RangGroupe = 6 AndAlso
                           art.TarifArticle.CodeReference.StartsWith("BC_TIP_20", StringComparison.OrdinalIgnoreCase) Then _
                            nbElementArt += art.NombreElement * 20

                            If art.RangGroupe = 7 Then _
                                nbElementArt += art.NombreElement

                            If art.RangGroupe = 8 Then _
                                nbElementArt += art.NombreElement

                        End If

                    Next

                    ' Uses the same exclusion list as the previous branch, so the fee lines are
                    ' never counted as ordinary articles.
                    hasNbArticle = False

                    For Each art In cde.Articles

                        If art.NombreElement <> 0 AndAlso art.HasTarifArticle Then

                            Select Case art.TarifArticle.CodeReference

                                Case "OC_CARN_A4", "PORT", "SUP_COM_UR"

                                Case Else

                                    hasNbArticle = True

                            End Select

                        End If

                    Next

                    ' Rewrite pass. Articles without a tariff are skipped for both fee lines, on
                    ' urgent and non-urgent ids alike.
                    For Each art In cde.Articles

                        If art.HasTarifArticle Then

                            If UniqueId.EndsWith("URGENT", StringComparison.OrdinalIgnoreCase) Then

                                If art.TarifArticle.CodeReference = "SUP_COM_UR" Then
                                    art.NombreElement = nbElementArt
                                End If

                                If art.TarifArticle.CodeReference = "SUP_COM_UR" Then
                                    cde.RecalculTotaux()
                                    Me.OnRequireArticleMaj(New CdeArticleEventArgs(art))
                                End If

                            End If

                            If art.TarifArticle.CodeReference = "PORT" Then
                                art.NombreElement = If(hasNbArticle, 1, 0)
                            End If

                            If art.TarifArticle.CodeReference = "PORT" Then
                                cde.RecalculTotaux()
                                Me.OnRequireArticleMaj(New CdeArticleEventArgs(art))
                            End If

                        End If

                    Next

                ' This form has only the PORT rule. SUP_COM_UR is not on its exclusion list, so a
                ' line with that reference and a nonzero quantity counts as an ordinary article.
                Case "BCOC_2014_S1"

                    hasNbArticle = False

                    For Each art In cde.Articles

                        If art.NombreElement <> 0 AndAlso art.HasTarifArticle Then

                            Select Case art.TarifArticle.CodeReference

                                Case "OC_CARN_A4", "PORT"

                                Case Else

                                    hasNbArticle = True

                            End Select

                        End If

                    Next

                    ' PORT is set, then recalculated and announced, on every call whether or not
                    ' its value changed.
                    For Each art In cde.Articles

                        If art.HasTarifArticle Then

                            If art.TarifArticle.CodeReference = "PORT" Then
                                art.NombreElement = If(hasNbArticle, 1, 0)
                            End If

                            If art.TarifArticle.CodeReference = "PORT" Then
                                cde.RecalculTotaux()
                                Me.OnRequireArticleMaj(New CdeArticleEventArgs(art))
                            End If

                        End If

                    Next

                ' Groups 1 and 2 count single here. One unit in group 5 with a BC_TIP_20 reference
                ' counts as 20.
                Case "BCOC_2013_S2"

                    For Each art In cde.Articles

                        If art.HasTarifArticle Then

                            If art.RangGroupe = 1 Or art.RangGroupe = 2 Then
                                codeNbElement += art.NombreElement
                            End If

                            If art.RangGroupe = 5 AndAlso
                           art.TarifArticle.CodeReference.StartsWith("BC_TIP_20", StringComparison.OrdinalIgnoreCase) Then _
                            codeNbElement += art.NombreElement * 20

                            If art.RangGroupe = 6 Then
                                codeNbElement += art.NombreElement
                            End If

                            If art.RangGroupe = 6 Then
                                codeNbElement += art.NombreElement
                            End If

                        End If

                    Next

                    ' PORT is 1 whenever the count above is positive.
                    For Each art In cde.Articles

                        If art.HasTarifArticle Then

                            If art.TarifArticle.CodeReference = "PORT" Then
                                art.NombreElement = If(codeNbElement > 0, 1, 0)
                            End If

                            If art.TarifArticle.CodeReference = "PORT" Then
                                cde.RecalculTotaux()
                                Me.OnRequireArticleMaj(New CdeArticleEventArgs(art))
                            End If

                        End If

                    Next

                ' SUB_ references in groups 1 and 2 are not counted. They are the lines whose
                ' quantities this branch writes.
                Case "BCOC_2013_S1"

                    For Each art In cde.Articles
                        If art.HasTarifArticle Then

                            If (art.RangGroupe = 1 Or art.RangGroupe = 2) AndAlso
                           Not art.TarifArticle.CodeReference.StartsWith("SUB_", StringComparison.OrdinalIgnoreCase) Then
                                codeNbElement += art.NombreElement
                            End If

                            If art.RangGroupe = 5 AndAlso
                           art.TarifArticle.CodeReference.StartsWith("BC_TIP_20", StringComparison.OrdinalIgnoreCase) Then _
                            codeNbElement += art.NombreElement * 20

                            If art.RangGroupe = 6 Then
                                codeNbElement += art.NombreElement
                            End If

                            If art.RangGroupe = 6 Then
                                codeNbElement += art.NombreElement
                            End If

                            ' The two references BC_PA_J_EL and BC_PAT_I1 feed a separate counter
                            ' that sets the SUB_ lines.
                            If art.TarifArticle.CodeReference = "BC_PA_J_EL" Then
                                codeNbElementElec += art.NombreElement
                            End If

                            If art.TarifArticle.CodeReference = "BC_PAT_I1" Then
                                codeNbElementElec += art.NombreElement
                            End If

                        End If

                    Next

                    ' Both kinds of fee line are written, then recalculated, on every call.
                    For Each art In cde.Articles

                        If art.HasTarifArticle Then

                            If art.TarifArticle.CodeReference = "PORT" Then
                                art.NombreElement = If(codeNbElement > 0, 1, 0)
                            End If

                            ' Every SUB_ line gets the same quantity. The If keeps a negative sum
                            ' at 0. For example, 2 BC_PA_J_EL plus 1 BC_PAT_I1 gives 3.
                            If art.TarifArticle.CodeReference.StartsWith("SUB_", StringComparison.OrdinalIgnoreCase) Then
                                art.NombreElement = If(codeNbElementElec > 0, codeNbElementElec, 0)
                            End If

                            ' Or evaluates both StartsWith calls. Any PORT or SUB_ line is
                            ' recalculated and announced, whether or not it changed.
                            If art.TarifArticle.CodeReference = "PORT" Or
                           art.TarifArticle.CodeReference.StartsWith("SUB_", StringComparison.OrdinalIgnoreCase) Then
                                cde.RecalculTotaux()
                                Me.OnRequireArticleMaj(New CdeArticleEventArgs(art))
                            End If

                        End If

                    Next

                ' Only the SUB_ lines are maintained here, from the BC_RI_ELEC and BC_PAT_ELE
                ' quantities.
                Case "BCOC_ELECTRO_2013_S1"

                    For Each art In cde.Articles
                        If art.HasTarifArticle Then

                            If art.TarifArticle.CodeReference = "BC_RI_ELEC" Then
                                codeNbElementElectro += art.NombreElement
                            End If

                            If art.TarifArticle.CodeReference = "BC_PAT_ELE" Then
                                codeNbElementElectro += art.NombreElement
                            End If

                        End If

                    Next

                    For Each art In cde.Articles

                        If art.HasTarifArticle Then

                            If art.TarifArticle.CodeReference.StartsWith("SUB_", StringComparison.OrdinalIgnoreCase) Then
                                ' Same floor at 0 as in the 2013_S1 branch. For example, 1
                                ' BC_RI_ELEC plus 4 BC_PAT_ELE give 5 on every SUB_ line.
                                art.NombreElement = If(codeNbElementElectro > 0, codeNbElementElectro, 0)
                            End If

                            ' Recalculated and announced on every call, even when nothing changed.
                            If art.TarifArticle.CodeReference.StartsWith("SUB_", StringComparison.OrdinalIgnoreCase) Then
                                cde.RecalculTotaux()
                                Me.OnRequireArticleMaj(New CdeArticleEventArgs(art))
                            End If

                        End If

                    Next

            End Select

        End Sub

        ''' <summary>
        ''' Returns False when the user answers No. A No to the herd question ends the method at
        ''' once. A Yes there goes on to the urgent or manual question, or to the base validation.
        ''' </summary>
        Public Overrides Function ValidateCommande(cde As Commande) As Boolean

            ' A Nothing order is rejected before any question is shown.
            If cde Is Nothing Then Throw New ArgumentNullException("cde")

            ' When the order's Tiers is not a Cheptel, the herd question is skipped and the mode
            ' checks run directly.
            Dim cheptel = TryCast(cde.Tiers, Cheptel)

            If cheptel IsNot Nothing Then

                Const titre = "Commande - Saisie incomplète [ID: {0}]"
                ' The title carries the order's IdCommande, so the user can see which order is
                ' being questioned.
                Dim titreMsg = titre.ToFormatInvariant(cde.IdCommande)

                ' The question is asked only when both lookups return Nothing. If either
                ' production is found, the herd check passes.
                Dim isProdBovinAlo = cheptel.GetProductionActive("O")
                Dim isProdBovinAlp = cheptel.GetProductionActive("C")

                If isProdBovinAlo Is Nothing And isProdBovinAlp Is Nothing Then

                    Dim rep = UI.Core.UserMessage.MessageQuestion(UI.Core.MessageQuestionType.YesNo, titreMsg, "Le cheptel qui passe commande n'est pas actif au niveau de l'espèce ovine et caprine." & Environment.NewLine &
                                                                  "Voulez-vous quand-même facturer ce cheptel ?") = UI.Core.UserMessageResponse.Yes

                    If Not rep Then Return False
                End If

            End If


            ' This test uses a case-sensitive Contains, while the counting code uses a
            ' case-insensitive EndsWith. A Yes here returns True without running the base
            ' validation.
            If Me.UniqueId.Contains("URGENT") Then

                Dim rep = UI.Core.UserMessage.MessageQuestion(UI.Core.MessageQuestionType.YesNo, "ATTENTION",
                                           "Cette saisie de facturation est paramètrée en mode <URGENT>." & Environment.NewLine &
                                           "Etes-vous sûr de vouloir facturer cette commande dans ce mode ?") = UI.Core.UserMessageResponse.Yes

                Return rep

            ElseIf Me.UniqueId.Contains("MANUEL") Then

                ' MANUEL ids match no Case in InternalMajArticleSpecifique, so no quantity is
                ' filled in automatically. A Yes returns True without the base validation.
                Dim rep = UI.Core.UserMessage.MessageQuestion(UI.Core.MessageQuestionType.YesNo, "ATTENTION",
                                           "Cette saisie de facturation est paramètrée en mode <MANUEL>. Aucun automatisme (frais de ports, urgent, ...) n'est réalisé et c'est à vous de saisir l'ensemble des quantités à facturer pour chaque rubrique." & Environment.NewLine &
                                           "Etes-vous sûr de vouloir facturer cette commande dans ce mode ?") = UI.Core.UserMessageResponse.Yes

                Return rep

            Else

                ' Only ids that contain neither URGENT nor MANUEL reach the base validation.
                Return MyBase.ValidateCommande(cde)

            End If

        End Function

        ''' <summary>
        ''' The edition type is fixed for this form. The invoice passed in is not read.
        ''' </summary>
        Protected Overrides Function LoadAvisPrelevement(fact As Facture) As Type

            Return GetType(AvisPrelevementAutoOvinCaprin)

        End Function

        ''' <summary>
        ''' Like LoadAvisPrelevement, this returns a fixed type whatever the invoice.
        ''' </summary>
        Protected Overrides Function LoadRecu(fact As Facture) As Type

            Return GetType(RecuOvinCaprin)

        End Function

    End Class

End Namespace
