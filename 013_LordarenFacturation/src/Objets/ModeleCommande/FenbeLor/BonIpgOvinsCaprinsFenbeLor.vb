' Adjusts the automatic quantities on a sheep and goat order form, then asks the user to confirm
' the order and picks the printed outputs for its invoices. InternalMajArticleSpecifique branches
' on the inherited UniqueId. For most known forms it first totals weighted quantities from
' cde.Articles, then walks the articles again. On that second pass it sets the PORT line to 0 or 1
' and, on urgent or some 2013 forms, copies a total onto SUP_COM_UR or SUB_ lines. Each rewritten
' line is followed by cde.RecalculTotaux and OnRequireArticleMaj. ValidateCommande asks yes/no
' questions before deferring to the base check, and the two Load overrides return fixed edition
' types.
Imports System.Linq
Imports Lordaren.Facturation.Objets
Imports Lordaren.Elevage.Core
Imports GallaTor.Extensions

Namespace Objets.ModeleCommande.FenbeLor

    ''' <summary>
    ''' Behaviour differs only by the inherited UniqueId, so one class serves several yearly forms;
    ''' UniqueId, OnRequireArticleMaj and the default ValidateCommande come from the base class.
    ''' </summary>
    Public NotInheritable Class BonIpgOvinsCaprinsFenbeLor
        Inherits ElevageFenbeLorBonCommande

#Region "Constructeur"

        ''' <summary>
        ''' All setup is done by the base constructor with the given form.
        ''' </summary>
        Public Sub New(bon As BonCommande)
            MyBase.New(bon)
        End Sub

#End Region

#Region "Surcharges CommandeBase"

        ''' <summary>
        ''' Rewrites lines of the given order and throws ArgumentNullException when cde is Nothing.
        ''' Any UniqueId not listed in the Select, including the MANUEL ones, leaves every line
        ''' untouched.
        ''' </summary>
        Protected Overloads Overrides Sub InternalMajArticleSpecifique(cde As Commande)

            If cde Is Nothing Then Throw New ArgumentNullException("cde")

            'Déclaration des variables générales
            Dim val As Decimal = 0
            ' Set to True when a priced line with a non-zero quantity has a code outside the
            ' excluded list; it decides whether PORT gets 1 or 0.
            Dim isOnePort As Boolean

            ' Weighted item count that is copied onto SUP_COM_UR on urgent forms; the PORT
            ' decision does not use it.
            Dim sumOvin As Decimal = 0
            ' Sum of the BC_RI_ELEC and BC_PAT_ELE quantities, copied onto SUB_ lines for
            ' BCOC_ELECTRO_2013_S1.
            Dim sumFourrage As Decimal = 0

            ' Sum of the BC_PA_J_EL and BC_PAT_I1 quantities, copied onto SUB_ lines for
            ' BCOC_2013_S1.
            Dim somedic6 As Decimal = 0

            Select Case UniqueId
                ' Weighting for these forms: group 1 counts double, and groups 2, 8 and 9 count
                ' one per unit. Group 6 counts twenty per unit, but only for BC_TIP_20 codes.
                ' Group 7 counts one per unit only when the code contains BS. Example: 3 in group
                ' 1, 5 in group 2 and 1 BC_TIP_20 line in group 6 gives 6 + 5 + 20 = 31.
                Case "BCOC_2014_S2F", "BCOC_2014_S2F_URGENT", "BCOC_2015_S1", "BCOC_2015_S1_URGENT", "BCOC_2015_S2", "BCOC_2015_S2_URGENT"
                        For Each art As CdeArticle In cde.Articles
                            If art.RangGroupe = 1 Then
                                sumOvin += art.NombreElement * 2
                            End If
                            If art.RangGroupe = 2 Then
                                sumOvin += art.NombreElement
                            End If

                            ' HasTarifArticle is tested before TarifArticle with AndAlso, so lines
                            ' without a tariff are skipped instead of having their code read.
                            If art.RangGroupe = 6 AndAlso art.HasTarifArticle AndAlso art.TarifArticle.CodeReference.StartsWith("BC_TIP_20", StringComparison.Ordinal) Then
                                sumOvin += art.NombreElement * 20
                            End If

                            If art.RangGroupe = 7 AndAlso art.HasTarifArticle AndAlso art.TarifArticle.CodeReference.Contains("BS") Then
                                sumOvin += art.NombreElement
                            End If

                            If art.RangGroupe = 8 Then
                                sumOvin += art.NombreElement
                            End If


                            If art.RangGroupe = 9 Then
                                sumOvin += art.NombreElement
                            End If

                        Next

                        'déclenchement du port
                        isOnePort = False
                        ' Zero-quantity lines never trigger shipping. The PORT and SUP_COM_UR
                        ' lines are excluded as well, so quantities set on them by an earlier pass
                        ' cannot keep shipping switched on.
                        For Each art As CdeArticle In cde.Articles
                            If art.NombreElement <> 0 AndAlso art.HasTarifArticle Then
                                Select Case art.TarifArticle.CodeReference

                                    Case "OC_CARN_A4", "PORT", "SUP_COM_UR"
                                        'Pass
                                    Case Else
                                        isOnePort = True
                                End Select
                            End If
                        Next

                        For Each art As CdeArticle In cde.Articles
                            ' The URGENT test depends on the form, not the line, so on urgent
                            ' forms every SUP_COM_UR line receives sumOvin as its quantity.
                            If UniqueId.EndsWith("URGENT", StringComparison.Ordinal) Then 'supplément de commande urgente

                                If Not art.HasTarifArticle Then Continue For
                                If art.TarifArticle.CodeReference = "SUP_COM_UR" Then art.NombreElement = sumOvin
                                ' Totals are recalculated before the update event is raised, so
                                ' handlers see amounts that already include the new quantity.
                                If art.TarifArticle.CodeReference = "SUP_COM_UR" Then cde.RecalculTotaux() : Me.OnRequireArticleMaj(New CdeArticleEventArgs(art))

                            End If

                            If Not art.HasTarifArticle Then Continue For
                            ' PORT is overwritten on every pass: 1 when another line triggered
                            ' shipping, 0 otherwise, whatever value was entered before.
                            If art.TarifArticle.CodeReference = "PORT" Then art.NombreElement = CType(If(isOnePort = True, 1, 0), Decimal)
                            If art.TarifArticle.CodeReference = "PORT" Then cde.RecalculTotaux() : Me.OnRequireArticleMaj(New CdeArticleEventArgs(art))
                        Next

                ' Differs from the block above in three ways. Untariffed lines are skipped as a
                ' whole. Group 7 counts without the BS test. Group 9 is not counted.
                Case "BCOC_2014_S2", "BCOC_2014_S2_URGENT"
                        For Each art As CdeArticle In cde.Articles
                            If art.HasTarifArticle Then
                                If art.RangGroupe = 1 Then
                                    sumOvin += art.NombreElement * 2
                                End If
                                If art.RangGroupe = 2 Then
                                    sumOvin += art.NombreElement
                                End If

                                If art.RangGroupe = 6 AndAlso art.TarifArticle.CodeReference.StartsWith("BC_TIP_20", StringComparison.Ordinal) Then
                                    sumOvin += art.NombreElement * 20
                                End If

                                If art.RangGroupe = 7 Then
                                    sumOvin += art.NombreElement
                                End If

                                If art.RangGroupe = 8 Then
                                    sumOvin += art.NombreElement
                                End If
                            End If

                        Next

                        'déclenchement du port
                        isOnePort = False
                        For Each art As CdeArticle In cde.Articles
                            If art.NombreElement <> 0 AndAlso art.HasTarifArticle Then
                                Select Case art.TarifArticle.CodeReference

                                    Case "OC_CARN_A4", "PORT", "SUP_COM_UR"
                                        'Pass
                                    Case Else
                                        isOnePort = True
                                End Select
                            End If
                        Next


                        For Each art As CdeArticle In cde.Articles
                            If art.HasTarifArticle Then
                                If UniqueId.EndsWith("URGENT", StringComparison.Ordinal) Then 'supplément de commande urgente

                                    If art.TarifArticle.CodeReference = "SUP_COM_UR" Then art.NombreElement = sumOvin
                                    If art.TarifArticle.CodeReference = "SUP_COM_UR" Then cde.RecalculTotaux() : Me.OnRequireArticleMaj(New CdeArticleEventArgs(art))
                                End If

                                If art.TarifArticle.CodeReference = "PORT" Then art.NombreElement = CType(If(isOnePort = True, 1, 0), Decimal)
                                If art.TarifArticle.CodeReference = "PORT" Then cde.RecalculTotaux() : Me.OnRequireArticleMaj(New CdeArticleEventArgs(art))
                            End If
                        Next

                ' No weighted total is built for this form; only the PORT line is driven, and
                ' SUP_COM_UR is not in the exclusion list here.
                Case "BCOC_2014_S1" 'Acte élec
                    'déclenchement du port
                    isOnePort = False
                    For Each art As CdeArticle In cde.Articles
                        If art.NombreElement <> 0 AndAlso art.HasTarifArticle Then
                            Select Case art.TarifArticle.CodeReference

                                Case "OC_CARN_A4", "PORT"
                                    'Pass
                                Case Else
                                    isOnePort = True
                            End Select
                        End If
                    Next

                    For Each art As CdeArticle In cde.Articles
                        If art.HasTarifArticle Then
                            If art.TarifArticle.CodeReference = "PORT" Then art.NombreElement = CType(If(isOnePort = True, 1, 0), Decimal)
                            If art.TarifArticle.CodeReference = "PORT" Then cde.RecalculTotaux() : Me.OnRequireArticleMaj(New CdeArticleEventArgs(art))
                        End If
                    Next


                ' Shipping here depends on the weighted value val being positive, not on any
                ' non-zero line. Groups 1 and 2 count one per unit, and group 5 counts twenty per
                ' unit for BC_TIP_20 codes. Example: 2 in group 1 plus 1 BC_TIP_20 line in group 5
                ' gives val = 22, so PORT becomes 1.
                Case "BCOC_2013_S2"
                    For Each art As CdeArticle In cde.Articles
                        ' Si article renseigné
                        If art.HasTarifArticle Then
                            'Addition des rubriques avec un groupe séparées

                            If art.RangGroupe = 1 Or art.RangGroupe = 2 Then
                                val += art.NombreElement
                            End If

                            If art.RangGroupe = 5 AndAlso art.TarifArticle.CodeReference.StartsWith("BC_TIP_20", StringComparison.Ordinal) Then
                                val += art.NombreElement * 20
                            End If

                            If art.RangGroupe = 6 Then
                                val += art.NombreElement
                            End If

                            If art.RangGroupe = 6 Then
                                val += art.NombreElement
                            End If
                        End If
                    Next

                    For Each art As CdeArticle In cde.Articles
                        ' Si article renseigné
                        If art.HasTarifArticle Then
                            ' A zero or negative val sets PORT to 0.
                            If art.TarifArticle.CodeReference = "PORT" Then art.NombreElement = CType(If(val > 0, 1, 0), Decimal)
                            If art.TarifArticle.CodeReference = "PORT" Then cde.RecalculTotaux() : Me.OnRequireArticleMaj(New CdeArticleEventArgs(art))
                        End If
                    Next

                ' Same weighting as BCOC_2013_S2, except that SUB_ lines in groups 1 and 2 are
                ' left out. This keeps the quantities written onto those lines in the next loop
                ' from feeding back into val on a later pass.
                Case "BCOC_2013_S1"
                    For Each art As CdeArticle In cde.Articles
                        ' Si article renseigné
                        If art.HasTarifArticle Then
                            'Addition des rubriques avec un groupe séparées

                            If (art.RangGroupe = 1 Or art.RangGroupe = 2) AndAlso Not art.TarifArticle.CodeReference.StartsWith("SUB_", StringComparison.Ordinal) Then
                                val += art.NombreElement
                            End If

                            If art.RangGroupe = 5 AndAlso art.TarifArticle.CodeReference.StartsWith("BC_TIP_20", StringComparison.Ordinal) Then
                                val += art.NombreElement * 20
                            End If

                            If art.RangGroupe = 6 Then
                                val += art.NombreElement
                            End If

                            If art.RangGroupe = 6 Then
                                val += art.NombreElement
                            End If

                            'Test pour anticiper la somme exacte des arti
                            If art.TarifArticle.CodeReference = "BC_PA_J_EL" Then somedic6 += art.NombreElement
                            ' These two codes are summed separately from val because their total
                            ' goes onto the SUB_ lines, not into the shipping decision.
                            If art.TarifArticle.CodeReference = "BC_PAT_I1" Then somedic6 += art.NombreElement

                        End If
                    Next

                    For Each art As CdeArticle In cde.Articles
                        ' Si article renseigné
                        If art.HasTarifArticle Then
                            If art.TarifArticle.CodeReference = "PORT" Then art.NombreElement = CType(If(val > 0, 1, 0), Decimal)

                            ' Every SUB_ line receives the whole somedic6 total, and a negative
                            ' total becomes 0. Example: 4 BC_PA_J_EL plus 3 BC_PAT_I1 puts 7 on
                            ' each SUB_ line.
                            If art.TarifArticle.CodeReference.StartsWith("SUB_", StringComparison.Ordinal) Then art.NombreElement = If(somedic6 > 0, somedic6, 0D)

                            ' Both the PORT and the SUB_ lines are refreshed and announced; other
                            ' lines only feed the totals.
                            If art.TarifArticle.CodeReference = "PORT" Or art.TarifArticle.CodeReference.StartsWith("SUB_", StringComparison.Ordinal) Then cde.RecalculTotaux() : Me.OnRequireArticleMaj(New CdeArticleEventArgs(art))

                        End If
                    Next


                ' Only SUB_ lines are driven for this form; no PORT line is changed.
                Case "BCOC_ELECTRO_2013_S1"
                    For Each art As CdeArticle In cde.Articles
                        ' Si article renseigné
                        If art.HasTarifArticle Then
                            'Addition des rubriques avec un groupe séparées

                            'Test pour anticiper la somme exacte des arti
                            If art.TarifArticle.CodeReference = "BC_RI_ELEC" Then sumFourrage += art.NombreElement
                            If art.TarifArticle.CodeReference = "BC_PAT_ELE" Then sumFourrage += art.NombreElement

                        End If
                    Next


                    For Each art As CdeArticle In cde.Articles
                        ' Si article renseigné
                        If art.HasTarifArticle Then

                            ' Each SUB_ line gets the full sumFourrage, or 0 when the sum is not
                            ' positive. Example: 2 BC_RI_ELEC and 5 BC_PAT_ELE give 7.
                            If art.TarifArticle.CodeReference.StartsWith("SUB_", StringComparison.Ordinal) Then art.NombreElement = If(sumFourrage > 0, sumFourrage, 0D)

                            If art.TarifArticle.CodeReference.StartsWith("SUB_", StringComparison.Ordinal) Then cde.RecalculTotaux() : Me.OnRequireArticleMaj(New CdeArticleEventArgs(art))

                        End If
                    Next

                ' Manual forms are listed so that no quantity is changed; the user enters every
                ' line, as the MANUEL prompt in ValidateCommande states.
                Case "BCOC_2013_S1_MANUEL", "BCOC_2013_S2_MANUEL", "BCOC_2014_S1_MANUEL"

                Case Else
            End Select

        End Sub

        ''' <summary>
        ''' Returns True to accept the order and throws ArgumentNullException for Nothing. When the
        ''' herd question is asked, its answer is returned at once, so the URGENT or MANUEL prompt
        ''' and the base validation are skipped.
        ''' </summary>
        Public Overrides Function ValidateCommande(cde As Commande) As Boolean
            If cde Is Nothing Then Throw New ArgumentNullException("cde")

            'Controle si le cheptel est actif avec la spéculation ovine et caprine
            Dim cheptel As Elevage.Objets.Belterex.Cheptel = TryCast(cde.Tiers, Elevage.Objets.Belterex.Cheptel)
            If cheptel IsNot Nothing Then
                Dim titre As String = "Commande - Saisie incomplète [ID: {0}]".ToFormatInvariant(cde.IdCommande)
                Dim oviPeriodeProduction As Elevage.Objets.Belterex.PeriodeProduction = cheptel.GetProductionActive("O")
                Dim capPeriodeProduction As Elevage.Objets.Belterex.PeriodeProduction = cheptel.GetProductionActive("C")
                ' The prompt appears only when GetProductionActive returns Nothing for both O and
                ' C; an active period for either one skips it.
                If oviPeriodeProduction Is Nothing And capPeriodeProduction Is Nothing Then
                    Return (GallaTor.UI.Core.UserMessage.MessageQuestion(GallaTor.UI.Core.MessageQuestionType.WarningYesNo, titre, _
                                                                           "Le cheptel qui passe commande n'est pas actif au niveau de l'espèce ovine et caprine." & Environment.NewLine & _
                                                                           "Voulez-vous quand-même facturer ce cheptel ?") = GallaTor.UI.Core.UserMessageResponse.Yes)
                End If
            End If

            ' URGENT is tested before MANUEL, so a UniqueId containing both words gets only the
            ' urgent prompt.
            If UniqueId.Contains("URGENT") Then
                Return (GallaTor.UI.Core.UserMessage.MessageQuestion(GallaTor.UI.Core.MessageQuestionType.WarningYesNo, "ATTENTION", "Cette saisie de facturation est paramètrée en mode <URGENT>." & Environment.NewLine & _
                                                                       "Etes-vous sûr de vouloir facturer cette commande dans ce mode ?") = GallaTor.UI.Core.UserMessageResponse.Yes)
            ElseIf UniqueId.Contains("MANUEL") Then
                Return (GallaTor.UI.Core.UserMessage.MessageQuestion(GallaTor.UI.Core.MessageQuestionType.WarningYesNo, "ATTENTION", "Cette saisie de facturation est paramètrée en mode <MANUEL>. Aucun automatisme (frais de ports, urgent, ...) n'est réalisé et c'est à vous de saisir l'ensemble des quantités à facturer pour chaque rubrique." & Environment.NewLine & _
                                                                       "Etes-vous sûr de vouloir facturer cette commande dans ce mode ?") = GallaTor.UI.Core.UserMessageResponse.Yes)
            Else
                ' Forms that are neither urgent nor manual fall back to the inherited validation.
                Return MyBase.ValidateCommande(cde)
            End If

        End Function


#End Region

#Region "Implémentation des types de sorties (editions) à utiliser pour les factures."

        ''' <summary>
        ''' The invoice argument is not read; every invoice from this form uses the
        ''' AvisPrelevementAutoOvinCaprin edition.
        ''' </summary>
        Protected Overrides Function LoadAvisPrelevement(fact As Facture) As System.Type
            Return GetType(Lordaren.Facturation.Editions.Publipostages.FenbeLor.AvisPrelevementAutoOvinCaprin)
        End Function

        ''' <summary>
        ''' The invoice argument is not read; every invoice from this form uses the RecuOvinCaprin
        ''' edition.
        ''' </summary>
        Protected Overrides Function LoadRecu(fact As Facture) As System.Type
            Return GetType(Lordaren.Facturation.Editions.Publipostages.FenbeLor.RecuOvinCaprin)
        End Function

#End Region

    End Class

End Namespace
