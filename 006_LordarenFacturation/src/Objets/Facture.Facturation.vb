Option Explicit On
Option Infer Off
Option Strict On

Imports System.Data.SqlClient

Imports GallaTor
Imports GallaTor.Objets.References
Imports GallaTor.UI.Core.UserMessage

Imports Lordaren.Core.Objets
Imports Lordaren.Facturation.Base.Constantes
Imports Lordaren.InterServices.Objets
Imports Lordaren.Progs.Objets.Security


Namespace Objets

    Partial Public Class Facture
        Inherits BaseLordarenUpdatableDataEntity
        Implements GallaTor.UI.Core.ITiersInformation
        Implements GallaTor.Objets.Core.ICopyable(Of Facture)
        Implements GallaTor.Objets.Core.IUpdatableAdresse
        Implements IFactureEntity
        Implements IElementBordereauAtm

#Region "Fields"

#End Region
        ' private fields

#Region "Public Methods"

        ''' <summary>
        ''' Delegates to the shared Facture.MettrePrelevementAuto with this invoice and returns its
        ''' result unchanged.
        ''' </summary>
        Public Function DeterminerPrelevementAuto() As Boolean Implements IFactureEntity.DeterminerPrelevementAuto
            Return Facture.MettrePrelevementAuto(Me)
        End Function

        ''' <summary>
        ''' Attaches a billing request of the same invoice type, which also puts the invoice into
        ''' billing.
        ''' </summary>
        Public Function DemanderFacturationCA67(demFact As Objets.DemandeFacturation, pCvo As ParamCvo) As Boolean
            If demFact Is Nothing Then Throw New ArgumentNullException("demFact")

            ' A type mismatch is refused silently, with no message, unlike the other refusals.
            If Me._TypeFacture <> demFact.TypeFacture Then
                Return False
            End If

            ' The request id is stored through MajDemandeFacturation in creation mode. That call
            ' runs the article, cancellation and contribution checks, puts the invoice into
            ' billing unless it has a contribution complement, and recomputes the status. Its
            ' Boolean is returned as is.
            Return Me.MajDemandeFacturation(demFact.IdDemandeFacturation, TypeMajDemFact.Creation, pCvo)
        End Function

        ''' <summary>
        ''' Detaching uses the cancellation path, so it can still be refused when a title or a
        ''' Bellemex order exists. No CIE parameters are passed because pCvo is read only on the
        ''' creation path.
        ''' </summary>
        Public Function OterDemandeFacturationCA67() As Boolean
            ' Code 0 means no billing request.
            Return Me.MajDemandeFacturation(0, TypeMajDemFact.Annulation, Nothing)
        End Function

        ''' <summary>
        ''' Validation and the actual link are done by MajRattachementLotPaiements; ordreDansLot is
        ''' stored as the invoice's position in the lot.
        ''' </summary>
        Public Function RattacherLotPaiements(lot As LotPaiements, ordreDansLot As Short) As Boolean
            If lot Is Nothing Then Throw New ArgumentNullException("lot")

            Return Me.MajRattachementLotPaiements(lot, ordreDansLot)
        End Function

        Public Function OterRattachementLotPaiements() As Boolean
            ' A Nothing lot with order 0 takes the detach branch, which resets the code, the lot
            ' and the order and never shows a message.
            Return Me.MajRattachementLotPaiements(Nothing, 0)
        End Function

        ''' <summary>
        ''' Rebuilds the header, address, articles and payments from the order. Returns False
        ''' without changing anything if the order lacks a year, tiers, organism or articles.
        ''' </summary>
        Friend Function LoadFactureFromCommande(cde As Commande) As Boolean
            If cde Is Nothing Then Return False
            If cde.Annee Is Nothing Then Return False
            If cde.Tiers Is Nothing Then Return False
            If cde.Organisme Is Nothing Then Return False
            If cde.Articles Is Nothing Then Return False
            '
            Dim lockArticles As Guid = Me.Articles.LockListChangedEvent
            Dim lockPaiements As Guid = Me.Paiements.LockListChangedEvent
            Dim lockStats As Guid = Me._stats.LockStatsSaving
            Try
            '
            Me.NumeroTiers = cde.NumeroTiers
            Me.Prestation = cde.Prestation
            Me.Annee = cde.Annee
            '
            With cde.Tiers
                ' The address always comes from the order's tiers, not from the invoice's previous
                ' address.
                Me.Destinataire1 = .Destinataire1
                Me.Destinataire2 = .Destinataire2
                Me.ComplementAdresse = .ComplementAdresse
                Me.AdresseVoie = .AdresseVoie
                Me.DistributionSpeciale = .DistributionSpeciale
                Me.CodePostal = .CodePostal
                Me.Commune = .Commune
                Me.Pays = .Pays
            End With
            '
            Me.Annule = cde.FactureAnnule
            ' The cancellation state is copied from the order's invoice-side fields, so a
            ' cancelled order yields a cancelled invoice.
            Me.DateAnnulation = cde.FactureDateAnnulation
            Me.UserAnnulation = cde.FactureUserAnnulation
            Me.MotifAnnulation = cde.FactureMotifAnnulation
            Me.Organisme = cde.Organisme
            ' Every invoice loaded from an order gets the literal origin "C".
            Me.OrigineCreation = "C"
            '
            Me.SetDateValeur(cde.DateValeur)
            Me.TypeFacture = cde.TypeFacture
            Me.AnneeMoisCL = cde.AnneeMoisCL
            Me.SecteurCL = cde.SecteurCL
            Me.Observations = cde.Commentaire
            Me.DateRealisationPrestation = cde.DateRealisationPrestation
            Me.TauxRemise = cde.TauxRemise
            '
            Me._CdCommande = cde.IdCommande
            ' The order id is written to the backing field and the loaded flag is reset, so the
            ' linked order is fetched again from the new id on next access.
            Me._Loaded_Commande = False
            '
            Dim dBellemexParArticle As New Dictionary(Of Integer, String)
            For Each art As Article In Me.Articles
                dBellemexParArticle(art.CodeTarifArticle) = art.BellemexCleRdo
            Next
            '
            Me.Articles.DeleteOnListRemove = True
            ' DeleteOnListRemove is switched on before each Clear, so the removed articles and
            ' payments are handled as deletions by their lists.
            Me.Articles.Clear()
            Me.Paiements.DeleteOnListRemove = True
            Me.Paiements.Clear()
            '
            Dim idFact As Integer = -1
            If Me.IdFacture <> 0 Then
                idFact = Me.IdFacture
            End If
            '
            For Each old As CdeArticle In cde.Articles
                ' Order lines with a quantity of zero are dropped.
                If old.NombreElement <> 0 Then
                    ' One new article is built per order line, copying quantity, tariff,
                    ' observations and discount.
                    Dim newArt As New Objets.Article
                    '
                    With newArt
                        .CodeFacture = idFact
                        .NombreElement = old.NombreElement
                        .TarifArticle = old.TarifArticle
                        .Observations = old.Observations
                        .TauxRemise = old.TauxRemise
                        '
                        Dim octCleRdo As String = String.Empty
                        ' The lookup uses CodeTarifArticle of the new article after TarifArticle
                        ' was set on it. For example, if an old article with code 12 held key "K",
                        ' a new line with code 12 gets "K"; lines with unmatched codes keep their
                        ' default key.
                        If dBellemexParArticle.TryGetValue(.CodeTarifArticle, octCleRdo) Then
                            .BellemexCleRdo = octCleRdo
                        End If
                    End With
                    '
                    Me.Articles.Add(newArt)
                End If
            Next
            '
            If cde.TypeFacture = "R" Or cde.TypeFacture = "G" Then
                ' Totals must be recalculated before MontantTotal is read for the payment amount.
                Me.RecalculTotaux()
                '
                Me.MettreFacturation(cde.DateValeur, Nothing, Nothing)
                '
                Dim newPmt As New Objets.Paiement
                With newPmt
                    .CodeFacture = idFact
                    .DatePaiement = cde.DateValeur
                    ' The payment amount is the total just recalculated from the rebuilt articles.
                    .MontantPaye = Me.MontantTotal
                    ' Type "R" keeps the order's payment type; type "G" always gets the code "X".
                    .CodeTypePaiement = If(cde.TypeFacture = "R", cde.TypePaiement, "X")
                    .Detail = cde.DetailPaiement
                    .EstAutomatique = True
                    .Origine = "SERV"
                End With
                ' Exactly one automatic payment is added, with origin "SERV".
                Me.Paiements.Add(newPmt)
            ElseIf Not Me.HasDemandeFacturation Then
                ' For other types the invoicing date is removed, unless a billing request is
                ' attached, since attaching a request is what puts the invoice into billing.
                Me.OterMiseFacturation()
            End If
            '
            Finally
            ' Runs even when the copy throws, so the lists and stats never stay locked.
            Me.Articles.UnlockListChangedEvent(lockArticles)
            Me.Paiements.UnlockListChangedEvent(lockPaiements)
            '
            Me._stats.UnlockStatsSaving(lockStats)
            End Try
            '
            Me.RecalculTotaux()
            ' Totals are recomputed again after unlocking. True is returned even if every order
            ' line had a quantity of zero and no article was kept.
            Return True
        End Function

#End Region

#Region "Private Methods"

        ''' <summary>
        ''' Validates and then applies the invoicing date, the payment deadline and the Bellemex
        ''' creation user, then pushes the RDO key to the articles and recomputes totals. Each
        ''' refusal shows a critical message and returns False before any field is touched. Only the
        ''' first failing check is reported.
        ''' </summary>
        Private Function MajMiseFacturation(dtMiseFact As Date, dtLimite As Date, octCleRdo As String, octUserCreation As String, pCvo As ParamCvo) As Boolean
            ' A Nothing date removes the invoicing date. That is refused once payments or a title
            ' exist. The other checks apply only when a date is being set.
            If dtMiseFact = Nothing Then
                ' Payments are checked before the title, so an invoice with both reports the
                ' payment message.
                If Me.HasPaiements Then
                    MessageCritical($"Facture - Donnée non modifiable [ID: {Me.IdFacture.ToNumberInvariantString}]", "La date de mise en facturation ne peut être supprimée car la facture possède un paiement.")
                    Return False
                ElseIf Me.HasTitre Then
                    MessageCritical($"Facture - Donnée non modifiable [ID: {Me.IdFacture.ToNumberInvariantString}]", "La date de mise en facturation ne peut être supprimée car la facture a déjà fait l'objet d'une émission d'un titre par la Chambre d'Agriculture.")
                    Return False
                End If
            ElseIf Me.NombreArticles = 0 Then
                MessageCritical($"Facture - Donnée incohérente [ID: {Me.IdFacture.ToNumberInvariantString}]", "La facture ne peut pas être mise en facturation car elle ne possède aucun article.")
                Return False
            ElseIf Me.Annule Then
                MessageCritical($"Facture - Donnée incohérente [ID: {Me.IdFacture.ToNumberInvariantString}]", "La facture ne peut pas être mise en facturation car elle est annulée.")
                Return False
            ElseIf dtMiseFact.Date < Me._DtValeur.Date Then
                MessageCritical($"Facture - Donnée incohérente [ID: {Me.IdFacture.ToNumberInvariantString}]", $"La date de mise en facturation ({dtMiseFact.ToShortDateString}) ne peut être inférieure à la date de valeur de la facture ({Me._DtValeur.ToShortDateString}).")
                Return False
            ElseIf Me.EstBellemex And String.IsNullOrEmpty(octCleRdo) Then
                ' A Bellemex invoice needs both a key and a user; the key is checked first.
                MessageCritical($"Facture - Donnée manquante [ID: {Me.IdFacture.ToNumberInvariantString}]", $"Un clé RDO doit être définie pour la mise en facturation d'une facture de type 'Bellemex'.")
                Return False
            ElseIf Me.EstBellemex And String.IsNullOrEmpty(octUserCreation) Then
                MessageCritical($"Facture - Donnée manquante [ID: {Me.IdFacture.ToNumberInvariantString}]", $"Un nom d'utilisateur de création au format Bellemex doit être défini pour la mise en facturation d'une facture de type 'Bellemex'.")
                Return False
            End If
            '
            If dtLimite <> Nothing And dtLimite.Date < dtMiseFact.Date Then
                MessageCritical($"Facture - Donnée incohérente [ID: {Me.IdFacture.ToNumberInvariantString}]", $"La date limite de paiement ({dtLimite.ToShortDateString}) ne peut être inférieure à la date de mise en facturation ({dtMiseFact.ToShortDateString}).")
                Return False
            End If
            '
            If Not Me._DtMiseEnFact = dtMiseFact.Date Then
                ' AdhesionPrelevement is announced as changing with the date, but its changed
                ' notification goes through OnPropertyChangedWithKeepDatastate.
                Me.OnPropertyChanging("DateMiseFacturation", "EstMiseFacturation", "AdhesionPrelevement")
                Me._DtMiseEnFact = dtMiseFact
                Me.OnPropertyChanged("DateMiseFacturation", "EstMiseFacturation")
                Me.OnPropertyChangedWithKeepDatastate("AdhesionPrelevement")
            End If
            If Not Me._DtLimitePaiement = dtLimite.Date Then
                Me.OnPropertyChanging("DateLimitePaiement", "EstHorsLimite")
                Me._DtLimitePaiement = dtLimite
                Me.OnPropertyChanged("DateLimitePaiement", "EstHorsLimite")
            End If
            ' Object.Equals also handles Nothing on either side, so clearing or first setting the
            ' user both raise notifications.
            If Not Object.Equals(Me._BellemexUserCreation, octUserCreation) Then
                Me.OnPropertyChanging("BellemexUserCreation")
                Me._BellemexUserCreation = octUserCreation
                Me.OnPropertyChanged("BellemexUserCreation")
            End If
            '
            MajMiseFacturationArticles(dtMiseFact, octCleRdo, pCvo)
            RecalculTotaux()
            '
            Return True
        End Function

        Private Sub MajMiseFacturationArticles(dtMiseFact As Date, octCleRdo As String, pCvo As ParamCvo)
            ' An empty key clears the key on every article.
            If String.IsNullOrEmpty(octCleRdo) Then
                For Each art As Article In Me.Articles
                    art.BellemexCleRdo = String.Empty
                Next
            Else
                ' CIE parameters are checked before the loop, so a missing parameter throws before
                ' any article is changed.
                If Me.HasCvo Then
                    Dim titreMsg As String = $"Facture n°{Me.IdFacture}  : "
                    If pCvo Is Nothing Then Throw New InvalidOperationException(titreMsg & "Pour cette facture avec CIE, les paramètres généraux de CIE doivent être définis.")
                    If String.IsNullOrEmpty(pCvo.SuffixeFactCie) Then Throw New InvalidOperationException(titreMsg & "Pour cette facture avec CIE, le suffixe de la clé RDO lorsqu'il y a de la CIE n'a pas été défini dans les paramètres généraux.")
                    If pCvo.DateDebutQualiac = Nothing Then Throw New InvalidOperationException(titreMsg & "Pour cette facture avec CIE, la date de démarrage de Qualiac lorsqu'il y a de la CIE n'a pas été définie dans les paramètres généraux.")
                End If
                '
                For Each art As Article In Me.Articles
                    ' The suffix is added only to articles with CIE when the invoicing date is on
                    ' or after the Qualiac start date. For example, key K and suffix S give "KS".
                    If art.HasCvo AndAlso dtMiseFact >= pCvo.DateDebutQualiac Then
                        art.BellemexCleRdo = octCleRdo & pCvo.SuffixeFactCie
                    Else
                        art.BellemexCleRdo = octCleRdo
                    End If
                Next
            End If
        End Sub

        Private Function DetermineBellemexCleRdo() As String
            ' Builds the key as the organism prefix, the tiers text with spaces removed, then the
            ' creation date as yyyyMMdd and time as HHmmss, joined by underscores. Example: prefix
            ' PRE and tiers text "A B" give "PRE_AB_" followed by the date and time parts. A
            ' missing prefix throws instead of producing a key.
            Dim titreMsg As String = $"Facture n°{Me.IdFacture}  : "
            '
            If String.IsNullOrEmpty(Me.Organisme.PrefixeServiceBellemex) Then
                Throw New InvalidOperationException(titreMsg & $"Pour l'organisme '{Me.Organisme.IdOrganisme}', aucun prefixe de service BELLEMEX n'est paramétré.")
            End If
            '
            Return $"{Me.Organisme.PrefixeServiceBellemex}_{Me.Tiers.ToString.Replace(" ", "")}_{Me.DateCreationWithTime.ToString("yyyyMMdd")}_{Me.DateCreationWithTime.ToString("HHmmss")}"
        End Function

        ''' <summary>
        ''' Resolves the Bellemex identifier of the creating user. Throws if the user or the
        ''' identifier cannot be found.
        ''' </summary>
        Private Function DetermineBellemexUserCreation() As String
            Dim titreMsg As String = $"Facture n°{Me.IdFacture}  : "
            Dim user As RegisteredUser
            '
            If Me.UserCreation = "JDUPONT" Then
                user = RegisteredUser.GetUser("POSTE\JDUPONT")
            Else
                user = RegisteredUser.GetUser("DOMAINE\" & Me.UserCreation)
            End If
            ' Failures here throw rather than showing a message, so callers get an exception, not
            ' False.
            If user Is Nothing Then
                Throw New InvalidOperationException(titreMsg & $"Impossible de charger les informations de l'utilisateur '{Me.UserCreation}' qui a créé cette facture.")
            End If
            If String.IsNullOrEmpty(user.IdentifiantBellemex) Then
                Throw New InvalidOperationException(titreMsg & $"Aucun identifiant Bellemex n'est défini au niveau de l'utilisateur '{Me.UserCreation} (ID : {user.IdUser})' qui a créé cette facture.")
            End If
            '
            Return user.IdentifiantBellemex
        End Function

        ''' <summary>
        ''' Validates, then sets or clears the billing request code, adjusts the invoicing date and
        ''' recomputes the status. Refusals show a critical message and return False before anything
        ''' changes.
        ''' </summary>
        Private Function MajDemandeFacturation(cdDemFacturation As Integer, maj As TypeMajDemFact, pCvo As ParamCvo) As Boolean
            ' Cancelling is refused while a title or an Bellemex order exists. The branches below
            ' apply only to creation.
            If maj = TypeMajDemFact.Annulation Then
                If Me.HasTitre Then
                    MessageCritical($"Facture - Donnée non modifiable [ID: {Me.IdFacture.ToNumberInvariantString}]", "La demande de facturation ne peut être supprimée car la facture possède un titre.")
                    Return False
                ElseIf Me.HasCommandesBellemex Then
                    MessageCritical($"Facture - Donnée non modifiable [ID: {Me.IdFacture.ToNumberInvariantString}]", "La demande de facturation ne peut être supprimée car la facture possède un commande Bellemex.")
                    Return False
                End If
            ElseIf Me.NombreArticles = 0 Then
                MessageCritical($"Facture - Donnée incohérente [ID: {Me.IdFacture.ToNumberInvariantString}]", "La demande de facturation ne peut être rattachée à cette facture car elle ne possède aucun article.")
                Return False
            ElseIf Me.Annule Then
                MessageCritical($"Facture - Donnée incohérente [ID: {Me.IdFacture.ToNumberInvariantString}]", "La demande de facturation ne peut être rattachée à cette facture car elle est annulée.")
                Return False
            ElseIf Me.HasComplementCotisation And Not Me.EstMiseFacturation Then
                MessageCritical($"Facture - Donnée incohérente [ID: {Me.IdFacture.ToNumberInvariantString}]", "La demande de facturation ne peut être rattachée à cette cotisation car elle n'est pas mise en facturation.")
                Return False
            End If
            '
            If maj = TypeMajDemFact.Creation AndAlso Not Me.HasComplementCotisation Then
                ' The invoicing date is today. The deadline is two months ahead for type "P" and
                ' one month for other types; for example, the 15th gives the 15th two months later
                ' for "P".
                If Me._TypeFacture = "P" Then
                    Me.MettreFacturation(Date.Now.Date, Date.Now.AddMonths(2).Date, pCvo)
                Else
                    Me.MettreFacturation(Date.Now.Date, Date.Now.AddMonths(1).Date, pCvo)
                End If
            End If
            '
            If Not Me._CdDemFacturation = cdDemFacturation Then
                Me.OnPropertyChanging("CodeDemandeFacturation")
                Me._CdDemFacturation = cdDemFacturation
                ' Reset so the linked request is reloaded from the new code.
                Me._Loaded_DemandeFacturation = False
                Me.OnPropertyChanged("CodeDemandeFacturation")
            End If
            '
            If maj = TypeMajDemFact.Annulation AndAlso Not Me.HasComplementCotisation Then
                ' On cancellation, invoicing is removed after the code is cleared, except for
                ' contribution complements, which keep their date.
                Me.OterMiseFacturation()
            End If
            '
            Me._stats.DetermineStatut(Me)
            Return True
        End Function

        Private Function MajRattachementLotPaiements(lot As LotPaiements, ordreDansLot As Short) As Boolean
            ' Checks apply only when attaching. Detaching is always accepted.
            If lot IsNot Nothing Then
                ' Only receipts that have articles, are not cancelled and are not contributions
                ' can join a lot.
                If Not Me.EstRecu Then
                    MessageCritical($"Facture - Donnée incohérente [ID: {Me.IdFacture.ToNumberInvariantString}]", "Ce facture ne peut être mise en lot de paiement car il ne s'agit pas d'un reçu.")
                    Return False
                ElseIf Me.NombreArticles = 0 Then
                    MessageCritical($"Facture - Donnée incohérente [ID: {Me.IdFacture.ToNumberInvariantString}]", "Ce reçu ne peut être mis en lot de paiement car il ne possède aucun article.")
                    Return False
                ElseIf Me.Annule Then
                    MessageCritical($"Facture - Donnée incohérente [ID: {Me.IdFacture.ToNumberInvariantString}]", "Ce reçu ne peut être mis en lot de paiement car il est annulé.")
                    Return False
                ElseIf Me.HasComplementCotisation Then
                    MessageCritical($"Facture - Donnée incohérente [ID: {Me.IdFacture.ToNumberInvariantString}]", "Ce reçu ne peut être mis en lot de paiement car il s'agit d'une cotisation.")
                    Return False
                End If
            End If
            '
            If lot Is Nothing Then
                ' Clearing does nothing when no lot is attached, so no notification is raised for
                ' an already detached invoice.
                If Not Me._CdLotPaiements = 0 Then
                    Me.OnPropertyChanging("CodeLotPaiements", "LotPaiements", "OrdreLotPaiements")
                    Me._CdLotPaiements = 0
                    Me._LotPaiements = Nothing
                    Me._OrdreLotPaiements = 0
                    ' Marked as loaded with no lot, so no lookup is attempted for a cleared code.
                    Me._Loaded_LotPaiements = True
                    Me.OnPropertyChanged("CodeLotPaiements", "LotPaiements", "OrdreLotPaiements")
                End If
            ElseIf Not Me._CdLotPaiements = lot.IdLotPaiements OrElse Not Me._OrdreLotPaiements = ordreDansLot Then
                Me.OnPropertyChanging("CodeLotPaiements", "LotPaiements", "OrdreLotPaiements")
                Me._LotPaiements = lot
                Me._CdLotPaiements = lot.IdLotPaiements
                Me._OrdreLotPaiements = ordreDansLot
                ' The given lot object is cached as loaded, so it is not fetched again from its
                ' id.
                Me._Loaded_LotPaiements = True
                Me.OnPropertyChanged("CodeLotPaiements", "LotPaiements", "OrdreLotPaiements")
            End If
            '
            Me._stats.DetermineStatut(Me)
            Return True
        End Function

#End Region

    End Class

End Namespace
