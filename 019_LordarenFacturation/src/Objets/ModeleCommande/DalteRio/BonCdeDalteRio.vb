' Defines sealed order-form variants that specialize ElevageDalteRioBonCommande. Each variant
' names the direct-debit notice type and the receipt type to use for an invoice. Some variants
' also recompute the quantities of designated articles from totals over other articles in the same
' order. Each such rewrite is followed by cde.RecalculTotaux and then by OnRequireArticleMaj, or
' OnRequireGlobalMaj as well, so listeners read the new amounts. The ValidateCommande overrides
' run their own checks first, warn through UserMessage and return False at the first failure, and
' otherwise return the base result.
Imports GallaTor.Objets.Core
Imports Lordaren.Elevage
Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.Elevage.Objets.GestionCheptel
Imports GallaTor.Extensions
Imports GallaTor.UI.Core
Imports Lordaren.Facturation.Editions.Publipostages.DalteRio

Namespace Objets.ModeleCommande.DalteRio

    ''' <summary>
    ''' Order form whose article quantities are never adjusted automatically and whose invoices use
    ''' the Divers notice and receipt.
    ''' </summary>
    Public NotInheritable Class BonEstElevage
        Inherits ElevageDalteRioBonCommande

#Region "Constructeurs"

        ''' <summary>
        ''' Hands the form definition to the base class; like every variant here, it keeps no state
        ''' of its own.
        ''' </summary>
        Public Sub New(ByVal bon As BonCommande)
            MyBase.New(bon)
        End Sub

#End Region

#Region "Méthodes"

        ''' <summary>
        ''' Empty on purpose: every article quantity stays exactly as entered, and no recalculation
        ''' or update event is raised.
        ''' </summary>
        Protected Overrides Sub InternalMajArticleSpecifique(ByVal cde As Commande)
        End Sub

        ''' <summary>
        ''' Returns a Type rather than an instance. The invoice argument is not consulted, so every
        ''' invoice from this form gets the same notice type.
        ''' </summary>
        Protected Overrides Function LoadAvisPrelevement(ByVal fact As Facture) As Type
            Return GetType(AvisPrelevementAutoDivers)
        End Function

        Protected Overrides Function LoadRecu(ByVal fact As Facture) As Type
            Return GetType(RecuDivers)
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Milk-recording order form: it fills in a missing CL sector from the herd, sets the base-fee
    ''' article on or off, and applies extra sector and month checks before the base validation.
    ''' </summary>
    Public NotInheritable Class BonControleLaitier
        Inherits ElevageDalteRioBonCommande

#Region "Constructeurs"

        Public Sub New(ByVal bon As BonCommande)
            MyBase.New(bon)
        End Sub

#End Region

#Region "Methodes"

        ''' <summary>
        ''' All work is gated on an order year of 2008 or later; earlier orders are returned
        ''' untouched. The steps are: fill SecteurCL, sum the rank-group 2 quantities, locate the
        ''' base-fee article, then set its quantity from that sum and the herd's complement count.
        ''' </summary>
        Protected Overrides Sub InternalMajArticleSpecifique(ByVal cde As Commande)
            If cde Is Nothing Then Throw New ArgumentNullException("cde")

            If cde.Annee >= 2008 Then
                Dim vl_total_place_lait As Decimal = 0
                Dim vl_cheptel As Cheptel
                Dim i, vl_index_contr_mat_trait, vl_nb_matcomp As Integer
                Dim vl_type_mat As TypeComplementCheptel

                ' TryCast yields Nothing when the order's party is not a Cheptel. Both the sector
                ' fill and the complement count are then skipped, and the fee depends only on the
                ' rank-2 total.
                vl_cheptel = TryCast(cde.Tiers, Cheptel)

                'MAJ SECTEUR CL POUR RAPPELER PROCEDURE DE VERIFICATION SI SECTEUR CL VIDE (POUR LES FACTURES)
                If String.IsNullOrEmpty(cde.SecteurCL) Then
                    ' Each link is checked separately, so a herd without an active dairy unit
                    ' leaves SecteurCL empty. ValidateCommande then rejects the order until a
                    ' sector is entered.
                    If vl_cheptel IsNot Nothing Then
                        If vl_cheptel.UniteLaitiereActive IsNot Nothing Then
                            cde.SecteurCL = vl_cheptel.UniteLaitiereActive.NumSecteur
                        End If
                    End If
                End If

                'MAJ PU POUR COTISATION DE BASE EN FONCTION DU CHECK BOUTON ELECTRONIQUE
                For Each vl_article As CdeArticle In cde.Articles
                    ' Only rank-group 2 articles feed the total. For example, two such lines with
                    ' quantities 30 and 12 give 42, while quantities in other groups are ignored.
                    If vl_article.RangGroupe = 2 Then
                        vl_total_place_lait += vl_article.NombreElement
                    End If
                Next

                ' -1 marks "not found". The loop stops at the first article referenced COT_BASE_M,
                ' so only that one is driven. Every article must have a TarifArticle, or reading
                ' CodeReference throws.
                vl_index_contr_mat_trait = -1
                For i = 0 To cde.Articles.Count - 1
                    If cde.Articles(i).TarifArticle.CodeReference = "COT_BASE_M" Then
                        vl_index_contr_mat_trait = i
                        Exit For
                    End If
                Next

                ' With no base-fee article, nothing below runs and no event is raised. Otherwise
                ' its quantity becomes 1 only when the rank-2 total is non-zero and the herd has
                ' no FACL_BAXCO complement. Example: total 42 with a count of 0 gives 1, total 42
                ' with a count of 1 gives 0, and a total of 0 always gives 0.
                If vl_index_contr_mat_trait <> -1 Then
                    vl_nb_matcomp = 0
                    ' The count stays 0 when there is no herd or when the complement type cannot
                    ' be loaded, which leaves the fee decided by the rank-2 total alone.
                    If vl_cheptel IsNot Nothing Then
                        'on récupère le type de matériel complémentaire
                        vl_type_mat = TypeComplementCheptel.Load("FACL_BAXCO", DalteRioGlobals.ServiceElevage67)
                        If vl_type_mat IsNot Nothing Then
                            ' on compte le nombre de matériel complémentaire PARENTS qu'il possède
                            vl_nb_matcomp = vl_type_mat.GetComplementCount(vl_cheptel, cde.DateValeur)
                        End If
                    End If
                    'on fait payer la cotisation de base 
                    cde.Articles(vl_index_contr_mat_trait).NombreElement = If((vl_total_place_lait = 0 Or vl_nb_matcomp > 0), 0, 1)

                    ' Totals are recomputed after the quantity change and before the events, so
                    ' handlers see amounts that already include the new fee quantity. The
                    ' article-level event precedes the global one.
                    cde.RecalculTotaux()
                    OnRequireArticleMaj(New CdeArticleEventArgs(cde.Articles(vl_index_contr_mat_trait)))
                    OnRequireGlobalMaj(EventArgs.Empty)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Orders before 2008 skip every local check and go straight to the base validation. The
        ''' checks run in order, and the first failure warns and returns False without calling the
        ''' base.
        ''' </summary>
        Public Overrides Function ValidateCommande(ByVal cde As Commande) As Boolean
            If cde Is Nothing Then Throw New ArgumentNullException("cde")

            ' Both titles are built up front with the order id formatted invariantly, whichever
            ' check ends up failing.
            Dim vl_titre_incomplet As String = "Commande - Saisie incomplète [ID: {0}]".ToFormatInvariant(cde.IdCommande)
            Dim vl_titre_non_valide As String = "Commande - Saisie non valide [ID: {0}]".ToFormatInvariant(cde.IdCommande)

            Dim vl_fin_periode As Date

            If cde.Annee >= 2008 Then
                If String.IsNullOrEmpty(cde.SecteurCL) Then
                    UserMessage.MessageWarning(vl_titre_incomplet, "Le secteur CL est obligatoire pour une prestation Contrôle Laitier.")
                    Return False
                End If

                ' "00" is treated as "no reference month chosen", the same as an empty sector for
                ' the previous check.
                If cde.MoisCL = "00" Then
                    UserMessage.MessageWarning(vl_titre_incomplet, "Le mois de référence est obligatoire pour une prestation Contrôle Laitier.")
                    Return False
                End If

                ' The period end for MoisCL in the order year is compared with the creation date.
                ' A period ending on or after the day the order was created is refused, except
                ' when MoisCL is "07", which bypasses this rule entirely.
                vl_fin_periode = cde.Annee.DonneDernierJourPeriode(cde.MoisCL)

                ' Cas particulier au : 01/07/2011
                ' vl_fin_periode >= cde.DateCreation => Cas où on veut facturer une période postèrieur ou identique à la date de saisie (Affectation de la période à 100%).
                If cde.MoisCL <> "07" And vl_fin_periode >= cde.DateCreation Then
                    ' Only reached when the month is not "07". The base validation is not
                    ' consulted in that case.
                    UserMessage.MessageWarning(vl_titre_non_valide, "Le mois de référence doit être strictment inférieur au mois de saisie.")
                    Return False
                End If
            End If

            Return MyBase.ValidateCommande(cde)
        End Function

        ''' <summary>
        ''' Both document choices are specific to milk recording and ignore the invoice passed in.
        ''' </summary>
        Protected Overrides Function LoadAvisPrelevement(ByVal fact As Facture) As Type
            Return GetType(AvisPrelevementAutoControleLaitier)
        End Function

        Protected Overrides Function LoadRecu(ByVal fact As Facture) As Type
            Return GetType(RecuControleLaitier)
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Overrides neither quantity handling nor validation here, so whatever the base class does for
    ''' those applies unchanged; only the notice and receipt types differ.
    ''' </summary>
    Public NotInheritable Class BonControleMachineATraire
        Inherits ElevageDalteRioBonCommande

#Region "Constructeurs"

        Public Sub New(ByVal bon As BonCommande)
            MyBase.New(bon)
        End Sub

#End Region

#Region "Méthodes"

        Protected Overrides Function LoadAvisPrelevement(ByVal fact As Facture) As Type
            Return GetType(AvisPrelevementAutoControleMat)
        End Function

        Protected Overrides Function LoadRecu(ByVal fact As Facture) As Type
            Return GetType(RecuControleMat)
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Equipment order form: one of three shipping articles is switched on according to the summed
    ''' rank-group 1 quantity, and validation requires an active sheep or goat production.
    ''' </summary>
    Public NotInheritable Class BonMaterielOvinsCaprins
        Inherits ElevageDalteRioBonCommande

#Region "Constructeurs"

        Public Sub New(ByVal bon As BonCommande)
            MyBase.New(bon)
        End Sub

#End Region

#Region "Méthodes"

        ''' <summary>
        ''' Works in two passes: the first sums every rank-group 1 quantity, and the second rewrites
        ''' the shipping articles from that sum. The sum must be complete before any shipping
        ''' quantity is set.
        ''' </summary>
        Protected Overrides Sub InternalMajArticleSpecifique(ByVal cde As Commande)
            If cde Is Nothing Then Throw New ArgumentNullException("cde")

            Dim vl_total_lettre_ovin As Decimal = 0

            'GESTION DU PAIEMENT DE LA PRESTATION DE GESTION
            For Each vl_article As CdeArticle In cde.Articles
                ' Only rank-group 1 lines count, each with weight 1. For example, lines of 20 and
                ' 35 give 55.
                If vl_article.RangGroupe = 1 Then
                    vl_total_lettre_ovin = vl_total_lettre_ovin + vl_article.NombreElement
                End If
            Next

            'GESTION DES PORTS OPTIONS
            For Each vl_article As CdeArticle In cde.Articles
                ' Bands: 1 to 49 selects OC_PORT_49, 50 to 100 selects OC_PORT100, and above 100
                ' selects OC_PORT101. With a total of 55, only OC_PORT100 gets 1. With a total of
                ' 0, all three get 0.
                If vl_article.TarifArticle.CodeReference = "OC_PORT_49" Then
                    vl_article.NombreElement = If(vl_total_lettre_ovin > 0 And vl_total_lettre_ovin <= 49, 1, 0)
                End If

                If vl_article.TarifArticle.CodeReference = "OC_PORT100" Then
                    vl_article.NombreElement = If(vl_total_lettre_ovin >= 50 And vl_total_lettre_ovin <= 100, 1, 0)
                End If

                If vl_article.TarifArticle.CodeReference = "OC_PORT101" Then
                    vl_article.NombreElement = If(vl_total_lettre_ovin > 100, 1, 0)
                End If

                ' Totals are recalculated and an update raised for each shipping article met. With
                ' all three present, that means three recalculations and three events, and no
                ' global event.
                If vl_article.TarifArticle.CodeReference = "OC_PORT_49" Or vl_article.TarifArticle.CodeReference = "OC_PORT100" Or vl_article.TarifArticle.CodeReference = "OC_PORT101" Then
                    cde.RecalculTotaux()
                    OnRequireArticleMaj(New CdeArticleEventArgs(vl_article))
                End If
            Next
        End Sub

        ''' <summary>
        ''' The check applies only when the party is a Cheptel; any other party falls through to the
        ''' base validation.
        ''' </summary>
        Public Overrides Function ValidateCommande(ByVal cde As Commande) As Boolean
            If cde Is Nothing Then Throw New ArgumentNullException("cde")

            Dim vl_cheptel_ovin_caprin As Cheptel

            vl_cheptel_ovin_caprin = TryCast(cde.Tiers, Cheptel)

            If vl_cheptel_ovin_caprin IsNot Nothing Then
                Dim vl_titre_incomplet As String = "Commande - Saisie incomplète [ID: {0}]".ToFormatInvariant(cde.IdCommande)

                Dim vl_pr_ovin, vl_pr_caprin As PeriodeProduction

                vl_pr_ovin = vl_cheptel_ovin_caprin.GetProductionActive("O")
                vl_pr_caprin = vl_cheptel_ovin_caprin.GetProductionActive("C")

                ' Fails only when neither the "O" nor the "C" production is active. One active
                ' production of either kind is enough.
                If vl_pr_ovin Is Nothing And vl_pr_caprin Is Nothing Then
                    UserMessage.MessageWarning(vl_titre_incomplet, "Le cheptel qui passe commande n'est pas actif au niveau de l'espèce ovine et caprine !")
                    Return False
                End If
            End If

            Return MyBase.ValidateCommande(cde)
        End Function

        Protected Overrides Function LoadAvisPrelevement(ByVal fact As Facture) As Type
            Return GetType(AvisPrelevementAutoOvinCaprin)
        End Function

        Protected Overrides Function LoadRecu(ByVal fact As Facture) As Type
            Return GetType(RecuOvinCaprin)
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Variant with a single shipping article, OC_PORT_QU, which is charged once as soon as any
    ''' rank-group 1 quantity is ordered.
    ''' </summary>
    Public NotInheritable Class BonMaterielOvinsCaprinsNains
        Inherits ElevageDalteRioBonCommande

#Region "Constructeurs"

        Public Sub New(ByVal bon As BonCommande)
            MyBase.New(bon)
        End Sub

#End Region

#Region "Méthodes"

        ''' <summary>
        ''' Same two passes as the other equipment forms, but without size bands. A positive rank-1
        ''' total sets OC_PORT_QU to 1, and zero sets it to 0.
        ''' </summary>
        Protected Overrides Sub InternalMajArticleSpecifique(ByVal cde As Commande)
            If cde Is Nothing Then Throw New ArgumentNullException("cde")

            Dim vl_total_lettre_ovin As Decimal = 0

            'GESTION DU PAIEMENT DE LA PRESTATION DE GESTION
            For Each vl_article As CdeArticle In cde.Articles
                If vl_article.RangGroupe = 1 Then
                    vl_total_lettre_ovin = vl_total_lettre_ovin + vl_article.NombreElement
                End If
            Next

            'GESTION DES PORTS OPTIONS
            For Each vl_article As CdeArticle In cde.Articles
                If vl_article.TarifArticle.CodeReference = "OC_PORT_QU" Then
                    vl_article.NombreElement = If(vl_total_lettre_ovin > 0, 1, 0)
                    ' Totals are recomputed right after the quantity change, so the article event
                    ' carries the up-to-date order.
                    cde.RecalculTotaux()
                    OnRequireArticleMaj(New CdeArticleEventArgs(vl_article))
                End If
            Next
        End Sub

        ''' <summary>
        ''' Same active-production requirement as the other equipment forms: at least one of "O" or
        ''' "C" must be active when the party is a Cheptel.
        ''' </summary>
        Public Overrides Function ValidateCommande(ByVal cde As Commande) As Boolean
            If cde Is Nothing Then Throw New ArgumentNullException("cde")

            Dim vl_cheptel_ovin_caprin As Cheptel

            vl_cheptel_ovin_caprin = TryCast(cde.Tiers, Cheptel)

            If vl_cheptel_ovin_caprin IsNot Nothing Then
                Dim vl_titre_incomplet As String = "Commande - Saisie incomplète [ID: {0}]".ToFormatInvariant(cde.IdCommande)

                Dim vl_pr_ovin, vl_pr_caprin As PeriodeProduction

                vl_pr_ovin = vl_cheptel_ovin_caprin.GetProductionActive("O")
                vl_pr_caprin = vl_cheptel_ovin_caprin.GetProductionActive("C")

                If vl_pr_ovin Is Nothing And vl_pr_caprin Is Nothing Then
                    UserMessage.MessageWarning(vl_titre_incomplet, "Le cheptel qui passe commande n'est pas actif au niveau de l'espèce ovine et caprine !")
                    Return False
                End If
            End If

            Return MyBase.ValidateCommande(cde)
        End Function

        Protected Overrides Function LoadAvisPrelevement(ByVal fact As Facture) As Type
            Return GetType(AvisPrelevementAutoOvinCaprin)
        End Function

        Protected Overrides Function LoadRecu(ByVal fact As Facture) As Type
            Return GetType(RecuOvinCaprin)
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Equipment form whose shipping bands use a weighted total over rank-groups 1 and 2.
    ''' </summary>
    Public NotInheritable Class BonMaterielOvinsCaprinsTipTag
        Inherits ElevageDalteRioBonCommande

#Region "Constructeurs"

        Public Sub New(ByVal bon As BonCommande)
            MyBase.New(bon)
        End Sub

#End Region

#Region "Méthodes"

        ''' <summary>
        ''' Each rank-group 1 unit counts 20 and each rank-group 2 unit counts 1. Example: 2 rank-1
        ''' units plus 15 rank-2 units give 55. Groups outside 1 and 2 are ignored.
        ''' </summary>
        Protected Overrides Sub InternalMajArticleSpecifique(ByVal cde As Commande)
            If cde Is Nothing Then Throw New ArgumentNullException("cde")

            Dim vl_total_tip_tag As Decimal = 0

            'GESTION DU PAIEMENT DE LA PRESTATION DE GESTION
            For Each vl_article As CdeArticle In cde.Articles
                If vl_article.RangGroupe = 1 Then
                    vl_total_tip_tag = vl_total_tip_tag + (vl_article.NombreElement * 20)
                End If

                If vl_article.RangGroupe = 2 Then
                    vl_total_tip_tag = vl_total_tip_tag + vl_article.NombreElement
                End If
            Next

            'GESTION DES PORTS OPTIONS
            For Each vl_article As CdeArticle In cde.Articles
                If vl_article.TarifArticle.CodeReference = "OC_PORT_49" Then
                    ' These bands differ from BonMaterielOvinsCaprins: 1 to 50 selects OC_PORT_49
                    ' and 51 to 100 selects OC_PORT100. The weighted total of 55 from the example
                    ' therefore selects OC_PORT100, and exactly 50 still selects OC_PORT_49.
                    vl_article.NombreElement = If(vl_total_tip_tag > 0 And vl_total_tip_tag <= 50, 1, 0)
                End If

                If vl_article.TarifArticle.CodeReference = "OC_PORT100" Then
                    vl_article.NombreElement = If(vl_total_tip_tag >= 51 And vl_total_tip_tag <= 100, 1, 0)
                End If

                If vl_article.TarifArticle.CodeReference = "OC_PORT101" Then
                    vl_article.NombreElement = If(vl_total_tip_tag > 100, 1, 0)
                End If

                ' As in the other forms, every matched shipping article triggers its own
                ' recalculation and article event.
                If vl_article.TarifArticle.CodeReference = "OC_PORT_49" Or vl_article.TarifArticle.CodeReference = "OC_PORT100" Or vl_article.TarifArticle.CodeReference = "OC_PORT101" Then
                    cde.RecalculTotaux()
                    OnRequireArticleMaj(New CdeArticleEventArgs(vl_article))
                End If
            Next
        End Sub

        ''' <summary>
        ''' Identical production check: the order is refused only for a Cheptel with neither
        ''' production active.
        ''' </summary>
        Public Overrides Function ValidateCommande(ByVal cde As Commande) As Boolean
            If cde Is Nothing Then Throw New ArgumentNullException("cde")

            Dim vl_cheptel_ovin_caprin As Cheptel

            vl_cheptel_ovin_caprin = TryCast(cde.Tiers, Cheptel)

            If vl_cheptel_ovin_caprin IsNot Nothing Then
                Dim vl_titre_incomplet As String = "Commande - Saisie incomplète [ID: {0}]".ToFormatInvariant(cde.IdCommande)

                Dim vl_pr_ovin, vl_pr_caprin As PeriodeProduction

                vl_pr_ovin = vl_cheptel_ovin_caprin.GetProductionActive("O")
                vl_pr_caprin = vl_cheptel_ovin_caprin.GetProductionActive("C")

                If vl_pr_ovin Is Nothing And vl_pr_caprin Is Nothing Then
                    UserMessage.MessageWarning(vl_titre_incomplet, "Le cheptel qui passe commande n'est pas actif au niveau de l'espèce ovine et caprine !")
                    Return False
                End If
            End If

            Return MyBase.ValidateCommande(cde)
        End Function

        Protected Overrides Function LoadAvisPrelevement(ByVal fact As Facture) As Type
            Return GetType(AvisPrelevementAutoOvinCaprin)
        End Function

        Protected Overrides Function LoadRecu(ByVal fact As Facture) As Type
            Return GetType(RecuOvinCaprin)
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Equipment form like the tip-tag variant, but rank-group 1 units carry a weight of 10.
    ''' </summary>
    Public NotInheritable Class BonMaterielOvinsCaprinsBarettesSouples
        Inherits ElevageDalteRioBonCommande

#Region "Constructeurs"

        Public Sub New(ByVal bon As BonCommande)
            MyBase.New(bon)
        End Sub

#End Region

#Region "Méthodes"

        ''' <summary>
        ''' Example: 5 rank-1 units give 50 and select OC_PORT_49. Adding 1 rank-2 unit gives 51 and
        ''' switches to OC_PORT100. The same 1–50 / 51–100 / above-100 bands apply as in the tip-tag
        ''' form.
        ''' </summary>
        Protected Overrides Sub InternalMajArticleSpecifique(ByVal cde As Commande)
            If cde Is Nothing Then Throw New ArgumentNullException("cde")

            Dim vl_total_lettre_ovin As Decimal = 0

            'GESTION DU PAIEMENT DE LA PRESTATION DE GESTION
            For Each vl_article As CdeArticle In cde.Articles
                If vl_article.RangGroupe = 1 Then
                    vl_total_lettre_ovin = vl_total_lettre_ovin + (vl_article.NombreElement * 10)
                End If

                If vl_article.RangGroupe = 2 Then
                    vl_total_lettre_ovin = vl_total_lettre_ovin + vl_article.NombreElement
                End If
            Next

            'GESTION DES PORTS OPTIONS
            For Each vl_article As CdeArticle In cde.Articles
                If vl_article.TarifArticle.CodeReference = "OC_PORT_49" Then
                    vl_article.NombreElement = If(vl_total_lettre_ovin > 0 And vl_total_lettre_ovin <= 50, 1, 0)
                End If

                If vl_article.TarifArticle.CodeReference = "OC_PORT100" Then
                    vl_article.NombreElement = If(vl_total_lettre_ovin >= 51 And vl_total_lettre_ovin <= 100, 1, 0)
                End If

                If vl_article.TarifArticle.CodeReference = "OC_PORT101" Then
                    vl_article.NombreElement = If(vl_total_lettre_ovin > 100, 1, 0)
                End If

                ' Recalculation and event follow each shipping article individually, so handlers
                ' may be notified up to three times in one pass.
                If vl_article.TarifArticle.CodeReference = "OC_PORT_49" Or vl_article.TarifArticle.CodeReference = "OC_PORT100" Or vl_article.TarifArticle.CodeReference = "OC_PORT101" Then
                    cde.RecalculTotaux()
                    OnRequireArticleMaj(New CdeArticleEventArgs(vl_article))
                End If
            Next
        End Sub

        ''' <summary>
        ''' Same production requirement; parties that are not herds skip it and rely on the base
        ''' validation.
        ''' </summary>
        Public Overrides Function ValidateCommande(ByVal cde As Commande) As Boolean
            If cde Is Nothing Then Throw New ArgumentNullException("cde")

            Dim vl_cheptel_ovin_caprin As Cheptel

            vl_cheptel_ovin_caprin = TryCast(cde.Tiers, Cheptel)

            If vl_cheptel_ovin_caprin IsNot Nothing Then
                Dim vl_titre_incomplet As String = "Commande - Saisie incomplète [ID: {0}]".ToFormatInvariant(cde.IdCommande)

                Dim vl_pr_ovin, vl_pr_caprin As PeriodeProduction

                vl_pr_ovin = vl_cheptel_ovin_caprin.GetProductionActive("O")
                vl_pr_caprin = vl_cheptel_ovin_caprin.GetProductionActive("C")

                If vl_pr_ovin Is Nothing And vl_pr_caprin Is Nothing Then
                    UserMessage.MessageWarning(vl_titre_incomplet, "Le cheptel qui passe commande n'est pas actif au niveau de l'espèce ovine et caprine !")
                    Return False
                End If
            End If

            Return MyBase.ValidateCommande(cde)
        End Function

        Protected Overrides Function LoadAvisPrelevement(ByVal fact As Facture) As Type
            Return GetType(AvisPrelevementAutoOvinCaprin)
        End Function

        Protected Overrides Function LoadRecu(ByVal fact As Facture) As Type
            Return GetType(RecuOvinCaprin)
        End Function

#End Region

    End Class

    ''' <summary>
    ''' No automatic quantities and no extra validation; the order uses the Divers notice and
    ''' receipt, the same as BonEstElevage.
    ''' </summary>
    Public NotInheritable Class BonEtatCivilBovinAdn
        Inherits ElevageDalteRioBonCommande

#Region "Constructeurs"

        Public Sub New(ByVal bon As BonCommande)
            MyBase.New(bon)
        End Sub

#End Region

#Region "Méthodes"

        ''' <summary>
        ''' Empty on purpose, so entered quantities are kept as they are.
        ''' </summary>
        Protected Overrides Sub InternalMajArticleSpecifique(ByVal cde As Commande)
        End Sub

        Protected Overrides Function LoadAvisPrelevement(ByVal fact As Facture) As Type
            Return GetType(AvisPrelevementAutoDivers)
        End Function

        Protected Overrides Function LoadRecu(ByVal fact As Facture) As Type
            Return GetType(RecuDivers)
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Behaves the same as BonEtatCivilBovinAdn: no quantity adjustment, no extra checks, and the
    ''' Divers document types.
    ''' </summary>
    Public NotInheritable Class BonEtatCivilBovin
        Inherits ElevageDalteRioBonCommande

#Region "Constructeurs"

        Public Sub New(ByVal bon As BonCommande)
            MyBase.New(bon)
        End Sub

#End Region

#Region "Méthodes"

        ''' <summary>
        ''' Empty override: no article is recalculated and no update event is raised.
        ''' </summary>
        Protected Overrides Sub InternalMajArticleSpecifique(ByVal cde As Commande)
        End Sub

        Protected Overrides Function LoadAvisPrelevement(ByVal fact As Facture) As Type
            Return GetType(AvisPrelevementAutoDivers)
        End Function

        Protected Overrides Function LoadRecu(ByVal fact As Facture) As Type
            Return GetType(RecuDivers)
        End Function

#End Region

    End Class

End Namespace
