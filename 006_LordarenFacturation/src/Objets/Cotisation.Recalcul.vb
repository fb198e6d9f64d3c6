' Keeps a Cotisation's invoice, its link to an ATM debt-transfer slip and its article totals
' consistent by regenerating and reloading them on demand. MajTransfertDetteATM checks an attach
' or detach request against the invoice, updates the slip fields with change notifications, then
' regenerates the invoice and recomputes the articles. InternalRegenererFacture rebuilds the
' Facture from the cotisation, saves it, then forces LoadRelatedFacture to reload it and cache its
' address and cancellation fields. The Lock/Unlock pairs set flags, and the invoice flag makes
' regeneration return False until it is cleared. Calculer derives three Total objects from the
' article dictionaries, and RecalculTotaux chains that with a reload of the CVO summary.
Imports Lordaren.Core.Objets
Imports GallaTor.EventArgs.Core
Imports GallaTor.Extensions.CollectionExtensions
Imports GallaTor.Extensions.StringExtensions
Imports GallaTor.Objets.Core
Imports GallaTor.UI.Core

Namespace Objets

    ' Nom de classe Cotisation convient pour une Cotisation seule, mais aussi pour un Complément Cotisation
    Partial Public Class Cotisation
        Inherits BaseLordarenUpdatableDataEntity
        Implements GallaTor.UI.Core.ITiersInformation
        Implements GallaTor.Objets.Core.ICopyable(Of Cotisation)
        Implements IFactureEntity
        Implements IElementTransfertDetteAtm
        Implements IScinderCvo

#Region "Cotisation versant + calculs de totaux (ancien système où les articles n'étaient pas stockés)"

#End Region

#Region "Facture"

        ' CD_TRAN_DETTE_ATM

        Private Function MajTransfertDetteATM(bord As BordereauTransDetteAtm) As Boolean
            ' The refusal title carries the complement id, formatted invariantly, and is shared by
            ' every refusal message below.
            Dim strMotifRefus As String = "Complément Cotisation - Donnée incohérente [ID: {0}]".ToFormatInvariant(Me.IdComplementCotisation)

            ' Regeneration fails, and nothing is changed, when regeneration is locked, the id is
            ' 0, the cotisation is marked ToDelete, or a blocking payment exists.
            If Not RegenererFacture() Then
                ' On a besoin de la facture pour traiter les erreurs d'incohérence qui suivent
                Return False
            End If

            ' The invoice is read once through the property and reused by the checks below; a
            ' missing invoice refuses the operation without any message.
            Dim objFacture = Me.Facture
            If objFacture Is Nothing Then
                Return False
            End If

            ' A Nothing slip means detach; any other slip means attach to it.
            If bord Is Nothing Then
                ' Cas d'annulation du transfert de la dette ATM => il faut qu'on soit déjà bien transférée

                If Me.CodeBordereauTransDetteAtm = 0 Then
                    ' On ne peut pas retirer l'ID d'un bordereau ATM si on n'était pas déjà transféré !
                    UserMessage.MessageCritical(strMotifRefus, "Le transfert de la dette CVO de cette cotisation ne peut être annulé car cette cotisation n'est rattachée à aucun bordereau de transfert de dette à l'ATM.")
                    Return False
                End If
            Else
                ' Cas de transfert de Dette ATM pour une Cotisation

                If Not objFacture.HasCvo Then
                    ' An attach is refused when the invoice carries no CVO.
                    UserMessage.MessageCritical(strMotifRefus, "La dette CVO de cette cotisation ne peut être transférée car il n'y a pas de C.V.O.")
                    Return False
                End If

                ' A title or billing request blocks the transfer unless the invoice has a payment
                ' incident or its AnneeTitre is 2009. Example: HasTitre True, no incident,
                ' AnneeTitre 2010 gives a refusal; the same invoice with AnneeTitre 2009 goes on
                ' to the next check.
                If Not objFacture.HasIncidentPaiement AndAlso (objFacture.HasTitre Or objFacture.HasDemandeFacturation) AndAlso objFacture.AnneeTitre <> 2009 Then
                    UserMessage.MessageCritical(strMotifRefus, "La dette CVO de cette cotisation ne peut être transférée car il existe un titre ou une demande de facturation.")
                    Return False
                End If

                ' Any non-zero code refuses, so attaching again to the slip already held is
                ' refused too.
                If Me.CodeBordereauTransDetteAtm <> 0 Then
                    UserMessage.MessageCritical(strMotifRefus, "La dette CVO de cette cotisation ne peut être transférée car elle appartient déjà à un autre bordereau de transfert de dette à l'ATM.")
                    Return False
                End If
            End If

            ' Fields, and their change notifications, only change when the stored code differs, so
            ' a no-op raises no events.
            If bord Is Nothing Then
                If Not _CdTransfertDetteAtm = 0 Then
                    MyBase.OnPropertyChanging(New String() {"BordereauTransDetteAtm", "CodeBordereauTransDetteAtm"})
                    _CdTransfertDetteAtm = 0
                    _BordereauTransDetteATM = Nothing
                    ' Setting the loaded flag, as LoadRelatedFacture does for the invoice, marks
                    ' the assigned value as current so it is not fetched again.
                    _Loaded_BordereauTransDetteATM = True
                    MyBase.OnPropertyChanged(New String() {"BordereauTransDetteAtm", "CodeBordereauTransDetteAtm"})
                End If
            Else
                ' The id and the slip object are stored together so the code and the object stay
                ' in step.
                If Not _CdTransfertDetteAtm = bord.IdBordereauTransDetteAtm Then
                    MyBase.OnPropertyChanging(New String() {"BordereauTransDetteAtm", "CodeBordereauTransDetteAtm"})
                    _CdTransfertDetteAtm = bord.IdBordereauTransDetteAtm
                    _BordereauTransDetteATM = bord
                    _Loaded_BordereauTransDetteATM = True
                    MyBase.OnPropertyChanged(New String() {"BordereauTransDetteAtm", "CodeBordereauTransDetteAtm"})
                End If
            End If

            ' L'annulation ou la modification de la facture nécessite une mise à jour du solde dans la facture
            If Not RegenererFacture() Then
                ' A failure here returns False while the slip fields above stay changed in memory.
                Return False
            End If

            ' Articles are recalculated after the invoice so the totals follow the new state.
            RecalculerArticles()

            Return True
        End Function

        ''' <summary>
        ''' Lazy loader guarded by _Loaded_Facture; InternalRegenererFacture clears that flag to
        ''' force a fresh read after saving.
        ''' </summary>
        Private Sub LoadRelatedFacture()
            If Not _Loaded_Facture Then
                ' The data state is locked for the load and released with the same Guid, and the
                ' closing event uses the keep-datastate variant, so filling these fields is not
                ' recorded as an edit.
                Dim lockGuid As Guid = MyBase.LockDateStateValue()
                ' The same property names are raised before and after the load; a new
                ' invoice-derived property must be added to both lists.
                MyBase.OnPropertyChanging(New String() {"Facture", "CodeFacture", _
                    "FactureDestinataire1", "FactureDestinataire2", "FactureComplementAdresse", "FactureAdresseVoie", "FactureDistributionSpeciale", "FactureCodePostal", "FactureCommune", "FacturePays", "FactureAdresseCompleteFormatted", "FactureAdresseCompleteAvecPaysFormatted", _
                    "FactureAnnule", "FactureDateAnnulation", "FactureMotifAnnulation", "FactureUserAnnulation", _
                    "FactureNumeroOrdre", "FactureLibelleNumeroOrdre", "FactureRestePayer", "FactureLibelleStatutCourt", "FactureLibelleStatutLong", _
                    "Editions", "HasEditionAvisPrelevement"})
                ' An id of 0 means there is no invoice to look up.
                _Facture = If(Me.IdComplementCotisation = 0, Nothing, Facture.Load(Me))
                ' Without an invoice, the cached fields fall back to an empty address and no
                ' cancellation data.
                If _Facture Is Nothing Then
                    _CdFacture = 0
                    _FactureAdresse = New Adresse
                    _Annule = Nothing
                    _DtAnnulation = Nothing
                    _MotifAnnulation = String.Empty
                    _UserAnnulation = String.Empty
                Else
                    ' The invoice id, address and cancellation fields are copied into the
                    ' cotisation's own fields.
                    _CdFacture = _Facture.IdFacture
                    _FactureAdresse = New Adresse(_Facture)
                    _Annule = _Facture.Annule
                    _DtAnnulation = _Facture.DateAnnulation
                    _MotifAnnulation = _Facture.MotifAnnulation
                    _UserAnnulation = _Facture.UserAnnulation
                End If
                _Loaded_Facture = True
                MyBase.OnPropertyChangedWithKeepDatastate(New String() {"Facture", "CodeFacture", _
                    "FactureDestinataire1", "FactureDestinataire2", "FactureComplementAdresse", "FactureAdresseVoie", "FactureDistributionSpeciale", "FactureCodePostal", "FactureCommune", "FacturePays", "FactureAdresseCompleteFormatted", "FactureAdresseCompleteAvecPaysFormatted", _
                    "FactureAnnule", "FactureDateAnnulation", "FactureMotifAnnulation", "FactureUserAnnulation", _
                    "FactureNumeroOrdre", "FactureLibelleNumeroOrdre", "FactureRestePayer", "FactureLibelleStatutCourt", "FactureLibelleStatutLong", _
                    "Editions", "HasEditionAvisPrelevement"})
                Me.UnlockDataStateValue(lockGuid)
            End If
        End Sub

#Region "Facture : affectation et modifications"

#End Region

#Region "Facture : Annulation"
#Region "FactureAnnule / FactureDateAnnulation / FactureMotifAnnulation / FactureUserAnnulation"

#End Region
#End Region

#End Region

#Region "Recalcul des valeurs == utile à lancer, pour s'assurer de leur bonne mise à jour"

#Region "Recalculer les champs de la facture à partir de la cotisation"

        ''' <summary>Bloquer les demandes de Régénération des Factures (par RegenererFacture()) jusqu'à un appel explicite à Me.UnlockRegenererFacture</summary>
        Public Sub LockRegenererFacture()
            ' While this flag is set, InternalRegenererFacture returns False at once, which in
            ' turn makes MajTransfertDetteATM refuse.
            _LockRegenererFacture = True
        End Sub
        ''' <summary>Débloquer les demandes de Régénération des Factures (par RegenererFacture()) permise par un LockRegenererFacture</summary>
        Public Sub UnlockRegenererFacture()
            _LockRegenererFacture = False
        End Sub

        ''' <summary>Régénérer (recalculer) la Facture associée à cette Cotisation</summary>
        Public Function RegenererFacture() As Boolean
            ' Both flags are False here, so the payment check below always applies to public
            ' calls.
            Return InternalRegenererFacture(False, False)
        End Function
        ''' <summary>Régénérer (recalculer) la Facture associée à cette Cotisation</summary>
        Private Function InternalRegenererFacture(ByVal bSkipTest As Boolean, ByVal bModeSpecial As Boolean) As Boolean
            ' Returns False without any work when locked, when the id is 0, or when the cotisation
            ' is marked ToDelete.
            If _LockRegenererFacture OrElse (Me.IdComplementCotisation = 0 Or Me.DataState = DataState.ToDelete) Then Return False

            LoadRelatedFacture()
            ' A new Facture is created when none exists; otherwise the existing one is refilled.
            If _Facture Is Nothing Then
                _Facture = New Facture
            Else
                If Not (bSkipTest Or bModeSpecial) Then
                    ' An existing invoice is regenerated only if every payment has an incident or
                    ' is of type "Z". Example: one "Z" payment plus one ordinary payment without
                    ' incident returns False. Either flag skips this check.
                    For Each paie As Paiement In _Facture.Paiements
                        If Not (paie.HasIncidentPaiement Or paie.CodeTypePaiement = "Z") Then
                            Return False
                        End If
                    Next
                End If
            End If
            ' Fill then save; either failing aborts with False, and _Facture keeps what was
            ' filled.
            If Not _Facture.LoadFactureFromCotisation(Me, bModeSpecial) Then Return False
            If Not _Facture.SaveToDatabase() Then Return False
            ' Clearing the flag forces a reload, so the cached fields reflect the invoice as
            ' saved.
            Me._Loaded_Facture = False
            LoadRelatedFacture()
            ' Success means the reload found an invoice.
            Return Me._Facture IsNot Nothing
        End Function
#End Region

#Region "Recalculer les totaux de la cotisation"

        ''' <summary>
        ''' Articles are recalculated first, then the CVO summary flag is cleared so
        ''' LoadRelatedBilanCvo reloads it.
        ''' </summary>
        Public Sub RecalculTotaux() Implements IFactureEntity.RecalculTotaux
            RecalculerArticles() 'on réinitialise bien les articles au passage
            Me._Loaded_BilanCvo = False
            LoadRelatedBilanCvo(True)
        End Sub

#End Region

#End Region

#Region "Recalcul des valeurs pour les Cotisations versant"

#Region "25/05/09 - CotisationValidee : Champ mis à jour dans la table correspondant car utilisé vraiment fréquemment (toutes les factures, tous les jours)"

        ''' <summary>Mettre à jour la propriété CotisationValidee</summary>
        Private Sub EvaluateCotisationValidee()
            ' The in-progress flag keeps a re-entrant call from evaluating again while the invoice
            ' is being read.
            If Not _EvaluationCotisationValidee_EnCours Then
                ' NewValue starts False and stays False when the cotisation is ToDelete, has no
                ' invoice, or its invoice has neither payments nor a title.
                Dim NewValue As Boolean
                If Not Me.DataState = DataState.ToDelete Then
                    _EvaluationCotisationValidee_EnCours = True
                    If Me.Facture IsNot Nothing Then
                        If Facture.HasPaiements Then
                            NewValue = True
                        ElseIf Facture.HasTitre Then
                            NewValue = True
                        End If
                    End If
                End If
                ' The property is only raised when the value changes, with the keep-datastate
                ' variant for the closing event.
                If Not Object.Equals(_CotisationValidee, NewValue) Then
                    MyBase.OnPropertyChanging(New String() {"CotisationValidee"})
                    _CotisationValidee = NewValue
                    MyBase.OnPropertyChangedWithKeepDatastate(New String() {"CotisationValidee"})
                End If
                ' The flag is cleared on every path through this block, including the ToDelete
                ' case.
                _EvaluationCotisationValidee_EnCours = False
            End If
        End Sub
#End Region

#Region "Articles des Cotisations (non stockés en base jusqu'à fin 2009, donc calculés par les classes AbatConst, TypoCalc... mais stockés ensuite)"

#Region "20/07/09 - Totaux : recalculés car non persistants => totaux avec et sans Facultatif en HT, TVA et TTC (car l'arrondi est fait sur le total HT)"

#Region "Recalcul des totaux lors des changements sur les articles"

        ''' <summary>Bloquer les demandes de Recalcul des Articles (par MajArticles()) jusqu'à un appel explicite à Me.UnlockMajArticle</summary>
        Public Sub LockMajArticle()
            ' This only sets the flag.
            _Lock_MajArticles = True
        End Sub
        ''' <summary>Débloquer les demandes de Recalcul des Articles (par MajArticles()) permise par un LockMajArticle</summary>
        Public Sub UnlockMajArticle()
            _Lock_MajArticles = False
        End Sub

        ''' <summary>Recalculer les totaux en fonction des Articles en cours</summary>
        Private Sub Calculer()
            ' The names raised before and after must match the totals rebuilt below.
            MyBase.OnPropertyChanging("TotalHT", "TotalTva", "TotalTtc", "NombreArticles", _
               "TotalHTSansFacultatif", "TotalTvaSansFacultatif", "TotalTtcSansFacultatif", "NombreArticlesSansFacultatif", _
               "TotalHTFacultatifSeul", "TotalTvaFacultatifSeul", "TotalTtcFacultatifSeul", "NombreArticlesFacultatifSeul")
            ' Fresh Total objects are built on each call rather than updating the previous ones.
            _TotalComplet = New Total
            _TotalSansFacultatif = New Total
            _TotalFacultatifSeul = New Total
            ' Amounts in the complete total sum every article whether or not it is selected, while
            ' the count uses only selected ones. Example: selected A at HT 100 and unselected B at
            ' HT 50, both non-optional, give TotalComplet.HT 150 but TotalSansFacultatif.HT 100.
            _TotalComplet.HT = _DicArticlesTous.Articles.Sum(Function(art As CotisationArticle) art.ReelHT)
            _TotalComplet.Tva = _DicArticlesTous.Articles.Sum(Function(art As CotisationArticle) art.ReelTva)
            _TotalComplet.Ttc = _DicArticlesTous.Articles.Sum(Function(art As CotisationArticle) art.ReelTtc)
            _TotalComplet.NombreArticles = _DicArticlesTous.Articles.Where(Function(art As CotisationArticle) art.Selectionne).Sum(Function(art2 As CotisationArticle) art2.NombreArticles)

            ' Articles are kept here only when they are selected and not Facultatif.
            _TotalSansFacultatif.HT = _DicArticlesTous.Articles.Where(Function(art As CotisationArticle) art.Selectionne And Not art.Facultatif).Sum(Function(art2 As CotisationArticle) art2.ReelHT)
            _TotalSansFacultatif.Tva = _DicArticlesTous.Articles.Where(Function(art As CotisationArticle) art.Selectionne And Not art.Facultatif).Sum(Function(art2 As CotisationArticle) art2.ReelTva)
            _TotalSansFacultatif.Ttc = _DicArticlesTous.Articles.Where(Function(art As CotisationArticle) art.Selectionne And Not art.Facultatif).Sum(Function(art2 As CotisationArticle) art2.ReelTtc)
            _TotalSansFacultatif.NombreArticles = _DicArticlesTous.Articles.Where(Function(art As CotisationArticle) art.Selectionne And Not art.Facultatif).Sum(Function(art2 As CotisationArticle) art2.NombreArticles)

            ' Unlike _DicArticlesTous, which is read above without a check, the optional
            ' dictionary is created empty when missing, so its totals come out as 0.
            If _DicArticlesFacultatifs Is Nothing Then
                _DicArticlesFacultatifs = New CotisationArticleDictionary
            End If
            ' Optional totals come from their own dictionary and sum all its articles, with no
            ' Selectionne filter.
            _TotalFacultatifSeul.HT = _DicArticlesFacultatifs.Articles.Sum(Function(art2 As CotisationArticle) art2.ReelHT)
            _TotalFacultatifSeul.Tva = _DicArticlesFacultatifs.Articles.Sum(Function(art2 As CotisationArticle) art2.ReelTva)
            _TotalFacultatifSeul.Ttc = _DicArticlesFacultatifs.Articles.Sum(Function(art2 As CotisationArticle) art2.ReelTtc)
            _TotalFacultatifSeul.NombreArticles = _DicArticlesFacultatifs.Articles.Sum(Function(art2 As CotisationArticle) art2.NombreArticles)
            MyBase.OnPropertyChanged("TotalHT", "TotalTva", "TotalTtc", "NombreArticles", _
                 "TotalHTSansFacultatif", "TotalTvaSansFacultatif", "TotalTtcSansFacultatif", "NombreArticlesSansFacultatif", _
                 "TotalHTFacultatifSeul", "TotalTvaFacultatifSeul", "TotalTtcFacultatifSeul", "NombreArticlesFacultatifSeul")
        End Sub

#End Region

        ''' <summary>Factoriser le code pour RegenererArticles() et User_PropertyChanged()</summary>
        Public Sub RegenererArticles()
            ' The handler is removed before the dictionary is dropped, so updates from the old
            ' dictionary no longer reach this cotisation; RecalculerArticles then rebuilds from
            ' scratch.
            If _DicArticlesTous IsNot Nothing Then
                RemoveHandler _DicArticlesTous.CotisationArticleUpdated, AddressOf Me.HandleCotisationArticleUpdated
                _DicArticlesTous = Nothing
            End If
            RecalculerArticles()
        End Sub

        ''' <summary>Factoriser le code pour RegenererArticles() et User_PropertyChanged()</summary>
        Private Sub RecalculerArticles()
            'puis calcule les articles à partir de la cotisation mise à jour
            MajArticleFromCotisation()
            ' Totals are computed after the article update, so they read the dictionaries as it
            ' left them.
            Calculer()
        End Sub
#End Region

#End Region

#End Region

    End Class
End Namespace
