' Recomputes an invoice's cached statistics (gross, discount, net, reductions, totals, payments)
' from its active articles, reductions and payments, derives a two-letter status code from them,
' and requests a database save when the values differ from the last saved snapshot. Evaluate
' drives the flow: it resets and sums the totals, then calls DetermineStatut, CheckIfDirty and
' CheckSave in that order. DetermineStatut can also be called on its own, and then it runs the two
' checks itself. The flags _Evaluate_EnCours and _DetermineStatut_EnCours stop nested calls from
' recomputing, and a Guid taken through LockStatsSaving blocks saving until it is released with
' the same Guid.
#Region " Imports "

Imports Lordaren.Facturation.Editions
Imports GallaTor.Objets
Imports GallaTor.Objets.Core

#End Region

Namespace Objets
    Partial Public Class Facture
        Inherits Lordaren.Core.Objets.BaseLordarenUpdatableDataEntity

#Region " Classes "

        Partial Private NotInheritable Class StatsFacture
            Inherits SerializablePropertyTrackingObject

#Region " Membres "

            ' Copie des données de la facture en base de données

            ' Données

            ' Locks

#End Region

#Region " Methodes "

            ''' <summary>
            ''' Rebuilds every statistic from scratch on each call; a call made while one is already
            ''' running returns without doing anything.
            ''' </summary>
            Public Sub Evaluate(ByVal fact As Facture)
                ' On protège contre la récursivité des appels
                If Not _Evaluate_EnCours Then
                    _Evaluate_EnCours = True

                    ' On ne doit pas recalculer pour rien
                    If fact.IsDataSaving Then
                        ' The flag must be cleared before leaving early, otherwise every later
                        ' call would see it set and skip the recomputation.
                        _Evaluate_EnCours = False
                        Exit Sub
                    End If

                    If fact Is Nothing Then
                        Throw New ArgumentNullException("fact")
                    End If

                    ' Changing notifications go out for all statistics before they are reset,
                    ' paired with the changed notifications raised once the new values are in
                    ' place.
                    OnPropertyChanging( _
                        "GroupesTva", "Brut", "Remise", "Net", "MontantTotal", _
                        "AjustementSuiteTitre", "TotalPaye", "RestePayer", _
                        "NombreArticles", "NombrePaiements", "DerniereDatePaiement", _
                        "Diminution", "Total")

                    ' Articles
                    _Brut = New Montant
                    _Remise = New Montant
                    _Net = New Montant
                    _MontantTotal = Nothing
                    _TotalPaye = Nothing
                    _ResteAPayer = Nothing
                    _NbArticles = Nothing
                    _NbPaiements = Nothing
                    _DerniereDatePaiement = Nothing
                    ' Diminutions
                    _Diminution = New Montant
                    ' Totals
                    _Total = New Montant

                    ' Calcul
                    If fact.Articles IsNot Nothing Then
                        Dim eventLock As Guid
                        ' Change events of the article list stay locked for the whole loop, and
                        ' the returned Guid is the key handed back to UnlockListChangedEvent
                        ' afterwards.
                        eventLock = fact.Articles.LockListChangedEvent

                        For Each art As Article In fact.Articles.ActiveItems
                            ' Each article receives the invoice's creation date and type before
                            ' its Brut, Remise and Net are read, so the sums use amounts computed
                            ' in that context.
                            art.SetParentElements(fact.DateCreation, fact.TypeFacture)

                            _Brut += art.Brut
                            _Remise += art.Remise
                            _Net += art.Net
                            _NbArticles += 1
                        Next

                        fact.Articles.UnlockListChangedEvent(eventLock)
                    End If

                    If fact.Diminutions IsNot Nothing Then
                        Dim eventLock As Guid
                        eventLock = fact.Diminutions.LockListChangedEvent

                        For Each dim_ As Diminution In fact.Diminutions.ActiveItems
                            _Diminution += dim_.Total
                        Next

                        fact.Diminutions.UnlockListChangedEvent(eventLock)
                    End If
                    ' The total is the articles' net minus the reductions summed from active
                    ' Diminution items.
                    _Total = _Net - _Diminution

                    ' Adds the stored title adjustment to the TTC total, e.g. a TTC total of 80
                    ' with an adjustment of 5 gives 85.
                    _MontantTotal = _Total.Ttc + _DbAjustementSuiteTitre

                    If fact.Paiements IsNot Nothing Then
                        Dim eventLock As Guid
                        eventLock = fact.Paiements.LockListChangedEvent

                        For Each paie As Paiement In fact.Paiements.ActiveItems
                            ' Payments with an incident and "diminution" payments are left out of
                            ' the paid total, the payment count and the latest payment date.
                            If Not paie.HasIncidentPaiement AndAlso _
                                Not paie.IsPaiementDiminution Then
                                _TotalPaye += paie.MontantPaye
                                _NbPaiements += 1
                                ' The default date marks that no payment date has been kept yet;
                                ' after it the latest date wins, e.g. payments dated the 3rd, 10th
                                ' and 5th keep the 10th.
                                If _DerniereDatePaiement = Nothing Then
                                    _DerniereDatePaiement = paie.DatePaiement
                                ElseIf _DerniereDatePaiement < paie.DatePaiement Then
                                    _DerniereDatePaiement = paie.DatePaiement
                                End If
                            End If
                        Next

                        fact.Paiements.UnlockListChangedEvent(eventLock)
                    End If

                    If fact.ModeArrondiArticle = Global.Lordaren.Facturation.Objets.ModeArrondiArticle.Arrondi Then
                        ' Each amount is rounded to two decimals before subtracting, with
                        ' Decimal.Round's default to-even midpoint rule: 100.005 and 50.004 give
                        ' 100.00 − 50.00 = 50.00, where the unrounded branch would give 50.001.
                        _ResteAPayer = Decimal.Round(_MontantTotal, 2) - Decimal.Round(_TotalPaye, 2)
                    Else
                        _ResteAPayer = _MontantTotal - _TotalPaye
                    End If

                    ' The status reads _ResteAPayer and _TotalPaye, so it must come after the
                    ' sums; because _Evaluate_EnCours is still set here, DetermineStatut skips its
                    ' own checks and they run once, just below.
                    DetermineStatut(fact)
                    CheckIfDirty()
                    CheckSave(fact)

                    ' The flag is cleared before the changed notifications, so handlers reacting
                    ' to them can trigger a new evaluation.
                    _Evaluate_EnCours = False
                    Me.OnPropertyChanged( _
                        "GroupesTva", "Brut", "Remise", "Net", "MontantTotal", _
                        "AjustementSuiteTitre", "TotalPaye", "RestePayer", _
                        "NombreArticles", "NombrePaiements", "DerniereDatePaiement", _
                        "Diminution", "Total")
                End If
            End Sub

            ''' <summary>
            ''' Maps the invoice and the computed sums to a two-letter status code; it reads
            ''' _ResteAPayer and _TotalPaye as last computed by Evaluate.
            ''' </summary>
            Public Sub DetermineStatut(ByVal fact As Facture)
                ' On protège contre la récursivité des appels
                If Not _DetermineStatut_EnCours Then
                    _DetermineStatut_EnCours = True

                    If fact Is Nothing Then
                        Throw New ArgumentNullException("fact")
                    End If


                    ' The out-of-limit flag is read up front and stored alongside the status code
                    ' in the StatutFacture built at the end.
                    Dim bHorsLimite As Boolean = fact.EstHorsLimite


                    Dim nouveauStatut As String

                    ' Branch order is the priority: a cancelled invoice stays "AN" whatever its
                    ' items or payments, and payment-based statuses are reached only once the
                    ' invoice has items, a non-zero net TTC and a DateMiseFacturation, and is not
                    ' caught by the Bellemex branch.
                    If fact.Annule Then
                        nouveauStatut = "AN"

                    ElseIf fact.Articles.Count = 0 Then
                        ' An invoice without articles is "AC" when it has a withdrawn CVO,
                        ' otherwise "NV".
                        If fact.HasCvoRetiree Then
                            nouveauStatut = "AC"
                        Else
                            nouveauStatut = "NV"
                        End If

                    ElseIf (fact.Net.Ttc = 0) Then   ' Dans le cas des avoir seulement
                        nouveauStatut = "PG"

                    ElseIf fact.DateMiseFacturation = Nothing Then
                        ' Without a billing date the invoice stays "AF", whatever its payments.
                        nouveauStatut = "AF"

                    ElseIf fact.EstBellemex And Not fact.HasCommandesBellemex Then
                        ' A Bellemex invoice without Bellemex orders becomes "XO" only when its
                        ' articles carry the RDO key and its billing request has a transmission;
                        ' every other case here is "AO".
                        If Not fact.ArticlesHasCleRdoBellemex Then
                            nouveauStatut = "AO"

                        ElseIf fact.HasDemandeFacturation AndAlso fact.DemandeFacturation.HasTransmission Then
                            nouveauStatut = "XO"

                        Else
                            nouveauStatut = "AO"

                        End If

                    Else
                        ' Settlement is an exact comparison with zero, so without the rounding
                        ' mode a remainder of 0.001 does not count as settled.
                        Dim bReste0 As Boolean = (_ResteAPayer = 0)
                        ' True when the counted payments add up to a positive amount, separating
                        ' partly paid from unpaid titles.
                        Dim bPaye As Boolean = (_TotalPaye > 0)

                        ' Payment modes are checked in this order: CVO debt transferred to ATM,
                        ' direct debit, titles, then a single payment; anything else ends as "AT".
                        If fact.HasDetteCvoTransfereAtm Then
                            'Dette CVO transférée à ATM 
                            If bReste0 Then
                                nouveauStatut = "DP"
                            Else
                                nouveauStatut = "DT"
                            End If

                        ElseIf fact.EstPrelevement Then
                            'Paiements par prélèvement
                            If bReste0 Then
                                ' A settled invoice is "PA" for both direct debit and titles; with
                                ' a payment incident, an accounting reminder selects the "X" code
                                ' over the "J" code.
                                nouveauStatut = "PA"
                            ElseIf fact.HasIncidentPaiement Then
                                If fact.HasRelanceCompta Then
                                    nouveauStatut = "PX"
                                Else
                                    nouveauStatut = "PJ"
                                End If
                            Else
                                If fact.HasRelanceCompta Then
                                    nouveauStatut = "PR"
                                Else
                                    nouveauStatut = "PT"
                                End If
                            End If

                        ElseIf fact.HasTitre Then
                            'Paiements par titres
                            If bReste0 Then
                                nouveauStatut = "PA"
                            ElseIf fact.HasIncidentPaiement Then
                                If fact.HasRelanceCompta Then
                                    nouveauStatut = "CX"
                                Else
                                    nouveauStatut = "CJ"
                                End If
                            Else
                                If fact.HasRelanceCompta Then
                                    ' Without an incident, a title invoice combines reminder or
                                    ' not with partly paid or unpaid into TL, TR, TP or TI.
                                    If bPaye Then
                                        nouveauStatut = "TL"
                                    Else
                                        nouveauStatut = "TR"
                                    End If
                                Else
                                    If bPaye Then
                                        nouveauStatut = "TP"
                                    Else
                                        nouveauStatut = "TI"
                                    End If
                                End If
                            End If

                        ElseIf fact.HasPaiementsWithoutDiminutions AndAlso fact.Paiements.Count = 1 Then
                            ' Les paiements "Diminution" ne sont pas pris en compte car ce n'est pas un paiement representatif
                            ' Mais une annulation (ou diminution) sur le panier moyen
                            If fact.Paiements(0).HasValidation Then
                                ' With a single payment, its validation takes priority over the
                                ' remaining amount: validated gives "PA" when paid and "VA"
                                ' otherwise, unvalidated gives "PA" only when nothing remains,
                                ' else "PP".
                                If fact.Paiements(0).HasPaiement Then
                                    ' mise en paiement reçus
                                    nouveauStatut = "PA"
                                Else
                                    ' Validé par ATM (sauf prélèvement et titre)
                                    nouveauStatut = "VA"
                                End If
                            ElseIf bReste0 Then
                                nouveauStatut = "PA"
                            Else
                                nouveauStatut = "PP"
                            End If
                        Else
                            ' Reached with several payments, or when
                            ' HasPaiementsWithoutDiminutions is false.
                            nouveauStatut = "AT"
                        End If
                    End If

                    ' Rebuilt on every call, even when the code is unchanged, so a change in the
                    ' out-of-limit flag alone is still picked up.
                    _StatutFacture = New StatutFacture(nouveauStatut, bHorsLimite)

                    ' Status notifications are raised only when the code actually changes.
                    If nouveauStatut <> _Statut Then
                        OnPropertyChanging( _
                            "Statut", "Etat", "LibelleStatutCourt", "LibelleStatutLong", _
                            "EstImpaye")
                        _Statut = nouveauStatut
                        OnPropertyChanged( _
                            "Statut", "Etat", "LibelleStatutCourt", "LibelleStatutLong", _
                            "EstImpaye")
                    End If

                    _DetermineStatut_EnCours = False
                    ' When called from Evaluate the dirty and save checks are left to Evaluate,
                    ' which runs them after its own steps.
                    If Not _Evaluate_EnCours Then
                        CheckIfDirty()
                        CheckSave(fact)
                    End If
                End If
            End Sub

            ''' <summary>
            ''' Compares the current values with the snapshot of the last save; MontantTotal and
            ''' AjustementSuiteTitre are not part of the comparison.
            ''' </summary>
            Private Sub CheckIfDirty()
                Dim dirty As Boolean

                If Statut = _DbStatut AndAlso _
                        Brut = _DbBrut AndAlso _
                        Remise = _DbRemise AndAlso _
                        Net = _DbNet AndAlso _
                        TotalPaye = _DbTotalPaye AndAlso _
                        RestePayer = _DbResteAPayer AndAlso _
                        NombreArticles = _DbNbArticles AndAlso _
                        NombrePaiements = _DbNbPaiements AndAlso _
                        DerniereDatePaiement = _DbDerniereDatePaiement AndAlso _
                        Diminution = _DbDiminution AndAlso _
                        Total = _DbTotal Then
                    dirty = False
                Else
                    dirty = True
                End If

                ' IsDirty notifications are raised only on a transition, not on every check.
                If dirty <> _IsDirty Then
                    OnPropertyChanging("IsDirty")
                    _IsDirty = dirty
                    OnPropertyChanged("IsDirty")
                End If
            End Sub

            Private Sub CheckSave(ByVal fact As Facture)
                ' A save is requested only while no saving lock is held, the invoice has a
                ' positive id, the statistics are dirty and Validate accepts the invoice.
                If _SavingLock = Guid.Empty AndAlso _IdFacture > 0 AndAlso _
                    _IsDirty AndAlso Validate(fact) Then

                    Dim callback As New NeedSaveToDatabaseEventArgs

                    OnNeedToSaveDatabase(callback)

                    ' The snapshot is refreshed only when the save reports success; otherwise the
                    ' statistics stay dirty and the next check asks again.
                    If callback.SaveResult Then
                        MajDbValues()
                    End If
                End If
            End Sub

            ''' <summary>
            ''' Copies the current values into the snapshot used by CheckIfDirty and clears IsDirty
            ''' directly, without raising notifications.
            ''' </summary>
            Private Sub MajDbValues()
                _DbStatut = Statut
                _DbBrut = Brut
                _DbRemise = Remise
                _DbNet = Net
                _DbTotalPaye = TotalPaye
                _DbResteAPayer = RestePayer
                _DbNbArticles = NombreArticles
                _DbNbPaiements = NombrePaiements
                _DbDerniereDatePaiement = DerniereDatePaiement
                _DbDiminution = Diminution
                _DbTotal = Total

                ' MontantTotal is recomputed from the saved TTC total plus the stored adjustment,
                ' the same formula Evaluate uses.
                _MontantTotal = Total.Ttc + _DbAjustementSuiteTitre
                _IsDirty = False
            End Sub

            ''' <summary>
            ''' Hands out a new Guid when no lock is held, otherwise Guid.Empty; the caller must
            ''' check for Guid.Empty and must not treat it as owning the lock.
            ''' </summary>
            Public Function LockStatsSaving() As Guid
                If _SavingLock = Guid.Empty Then
                    _SavingLock = Guid.NewGuid
                    Return _SavingLock
                Else
                    Return Guid.Empty
                End If
            End Function

            Public Sub UnlockStatsSaving(ByVal [lock] As Guid)
                ' Guid.Empty and any non-matching Guid are ignored, so a caller that did not
                ' obtain the lock cannot release someone else's.
                If [lock] <> Guid.Empty AndAlso [lock] = _SavingLock Then
                    _SavingLock = Guid.Empty
                End If
            End Sub

#End Region

        End Class

#End Region

#Region " Types "

        ' Objectif : retourner le premier ou le dernier objet d'une liste en fonction
        ' d'un type de date
        Protected Friend Enum TypeDateFind
            First
            Last
            ''' <summary>
            ''' PremiereEdition has the same underlying value as First, so the two compare equal and
            ''' select the same item.
            ''' </summary>
            PremiereEdition = First
        End Enum

        Private Enum TypeMajDemFact
            Creation
            Annulation
        End Enum

#End Region

    End Class

End Namespace
