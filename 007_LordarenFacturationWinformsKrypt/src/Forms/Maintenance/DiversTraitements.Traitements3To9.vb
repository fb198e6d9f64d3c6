' Five one-off maintenance jobs for direct-debit authorisations, invoices, contributions and
' slips, run from this form. Each job loads a collection and stops with a message if it is Nothing
' or empty, then sets the hourglass, sizes the progress bar to the item count, and advances the
' bar and status text once per item. Jobs 3 and 9 gather changed items into a new collection and
' save it once after the loop. Jobs 5 to 8 save each item as they go, so an early stop leaves
' earlier items already written. Every job ends by clearing the status text and progress bar and
' showing a summary or an error message.
Imports GallaTor
Imports GallaTor.Extensions
Imports GallaTor.Objets.References
Imports GallaTor.UI.Core
Imports GallaTor.Winforms.Krypton.Forms
Imports Lordaren.Facturation.Objets

Namespace Forms.Maintenance

    Partial Public NotInheritable Class DiversTraitements
        Inherits BaseForm

#Region " Traitements "

        ''' <summary>
        ''' Ends every CLAIT authorisation (skipping EDE67 ones that already have an end date) and
        ''' creates a follow-on authorisation with the same bank details, all written in one batch
        ''' save.
        ''' </summary>
        Private Sub Traitement3()

            Dim nombreMisesAJour As Int32
            Dim nombreCreations As Int32
            Dim compteurTraitement As Int32

            ' Recupération de la catégorie de prestation CLAIT
            Dim categorieTraLev = CategoriePrestation.GetCategoriePrestation(InterServices.Objets.Organisme.GetOrganisme("CRAEL"), "CLAIT")

            ' The category is needed for every new authorisation, so the job stops before loading
            ' anything else if it cannot be read.
            If categorieTraLev Is Nothing Then
                UserMessage.MessageCritical("Fin de traitement", "La catégorie <CLAIT> pour l'organisme <CRAEL> n'a pa pû être chargée.")
                Exit Sub
            End If

            ' Enchainement du traitement des demande
            Dim autorisations = AdhesionPrelAutoCollection.Load(False, AddressOf HandleBaseFormEvents)

            If autorisations Is Nothing OrElse autorisations.Count = 0 Then
                UserMessage.MessageCritical("Fin de traitement", "Aucune autorisation de prélèvement n'a été trouvée.")
                Exit Sub
            End If

            CursorSetHourglass()

            ' Gestion de la barre de progression.
            ProgressBarInitialize(autorisations.Count)

            ' Both updated and newly built authorisations go into this collection, so nothing
            ' reaches the database until the loop has finished.
            Dim autorisationsTraitees = AdhesionPrelAutoCollection.NewInstance

            For Each autorisation In autorisations
                compteurTraitement += 1
                ProgressBarSetValue(compteurTraitement)

                StatusSetInfo(FormIcons.Import, "Traitement de l'autorisation n°{0} en cours ....", autorisation.IdAdhesion)


                ' A Date compared with Nothing is compared with its default value, so "has an end
                ' date" means any value other than that default. Example: an EDE67 authorisation
                ' with an end date is skipped, but one with no end date is processed.
                If autorisation.CodeCategoriePrestation = "CLAIT" AndAlso Not (autorisation.CodeOrganisme = "EDE67" And autorisation.DateFinAutorisation <> Nothing) Then

                    ' Mise à jour de l'autorisation
                    If autorisation.DateFinAutorisation <> #12/31/2008# Then
                        ' An authorisation already ending on 31 December 2008 is not added or
                        ' counted as updated, but it still gets a new authorisation below.
                        autorisation.DateFinAutorisation = #12/31/2008#

                        ' A failed check jumps to the error branch and skips the batch save, so
                        ' none of this run's changes are written. Changes made in memory stay on
                        ' the loaded objects.
                        If Not autorisation.Validate() Then GoTo StopError

                        autorisationsTraitees.Add(autorisation)
                        nombreMisesAJour += 1

                    End If

                    ' Création de la nouvelle autorisation
                    Dim nouvelleAutorisation = New AdhesionPrelAuto() With {
                                                                            .NumeroTiers = autorisation.NumeroTiers,
                                                                            .CategoriePrestation = categorieTraLev,
                                                                            .DateDebutAutorisation = #1/1/2009#,
                                                                            .DateFinAutorisation = #12/31/2009#,
                                                                            .CodeBanque = autorisation.CodeBanque,
                                                                            .CodeGuichet = autorisation.CodeGuichet,
                                                                            .NumCompte = autorisation.NumCompte,
                                                                            .CleRib = autorisation.CleRib,
                                                                            .NomBanque = autorisation.NomBanque,
                                                                            .Observations = String.Concat("Chargé automatiquement à l'initialisation des autorisations de prélèvement C.L de la Chambre Regionale d'Agriculture le ", Date.Now.ToShortDateString(), ".")
                                                                           }

                    ' The new record starts on 1 January 2009. Visual Basic date literals read
                    ' month/day/year, so #12/31/2009# sets its end to 31 December 2009.
                    If Not nouvelleAutorisation.Validate() Then GoTo StopError

                    ' One authorisation is created for each matching authorisation, so the
                    ' creation count equals the number of CLAIT items processed.
                    autorisationsTraitees.Add(nouvelleAutorisation)
                    nombreCreations += 1
                End If

            Next

            ' Only one save is made for the whole batch. Its result alone decides between the
            ' success summary and the error message.
            If autorisationsTraitees.SaveToDatabase Then

                StatusClearInfo()
                ProgressBarReset()

                UserMessage.MessageInformation("Fin de traitement", "Le traitement s'est terminée avec succès." & Environment.NewLine &
                                               "L'opération a mis à jour {0} autorisations et créé {1} autorisations.", nombreMisesAJour, nombreCreations)

            Else

' This label is reached either when the batch save fails or when a validation inside the loop
' fails.
StopError:
                StatusClearInfo()
                ProgressBarReset()

                UserMessage.MessageCritical("Fin de traitement", "Une erreur s'est produite dans le traitement.")

            End If

        End Sub

        ''' <summary>
        ''' Suppression du paiement par défaut des prélèvements auto
        ''' </summary>
        Private Sub Traitement5()

            ' Removes the payments on direct-debit invoices, then resets their payment deadline
            ' and totals. Each invoice is saved on its own.
            Dim factures = FactureCollection.Load(AddressOf HandleBaseFormEvents)
            Dim donneesSupprimees = 0
            Dim compteurTraitement = 0

            ' An empty or missing invoice list gives a warning rather than a critical message,
            ' unlike the other jobs.
            If factures Is Nothing OrElse factures.Count = 0 Then
                UserMessage.MessageWarning("Fin de traitement", "Le traitement n'est pas possible car aucune facture n'a été trouvé.")
                Exit Sub
            End If

            CursorSetHourglass()

            ProgressBarInitialize(factures.Count)

            For Each facture In factures

                compteurTraitement += 1
                ProgressBarSetValue(compteurTraitement)
                StatusSetInfo(FormIcons.Import, "Traitement de la facture n°{0} en cours ....".ToFormatInvariant(facture.IdFacture))

                ' S'il s'agit d'une facture de prélèvement alors proposer de supprimer les paiements créés pour les prélèvements auto.
                If facture.EstPrelevement Then

                    ' On considère que seule la liste des paiements est pertinente.
                    If facture.NombrePaiements > 0 Then
                        ' Payments are removed only when the invoice reports at least one.
                        ' DeleteAll runs before Clear empties the in-memory list.
                        facture.Paiements.DeleteAll()
                        facture.Paiements.Clear()
                    End If

                    ' Modification de la date limite de paiement
                    If facture.EstMiseFacturation Then facture.SetDateLimitePaiement(facture.DateMiseFacturation.AddMonths(2))
                    ' Totals are recomputed after the payments are removed and the deadline is
                    ' changed, so the saved invoice reflects both.
                    facture.RecalculTotaux()

                    ' Mettre à jour ou créer la facture en base de données.
                    If facture.SaveToDatabase Then donneesSupprimees += 1

                End If

            Next

            ' A failed invoice save is not counted and does not stop the loop. The closing message
            ' is the same whatever the count.
            StatusClearInfo()
            ProgressBarReset()

            UserMessage.MessageInformation("Fin de traitement", "La suppression de paiements par défaut des prélèvements automatiques s'est déroulée sans erreur." & Environment.NewLine &
                                           "L'opération a mise à jour " & donneesSupprimees.ToNumberInvariantString & " factures.")

        End Sub

        ''' <summary>
        ''' Recomputes and saves the CVO summaries for the CRAEL organisation's 2009 and 2010
        ''' records in four phases: contributions, slips, ATM remittance slips with their details,
        ''' and ATM debt-transfer slips. Any failed save jumps to StopError and skips the later
        ''' phases. Summaries saved before the failure stay written.
        ''' </summary>
        Private Sub Traitement6()

            Dim compteurCotisationsTraitees As Int32
            Dim compteurBordereauxTraites As Int32
            Dim compteurBordereauxAtmsTraites As Int32
            Dim compteurDetailsTraites As Int32
            ' This counter differs by one letter from compteurBordereauxTransDetteAtm below. This
            ' one counts visited items and the other counts saves.
            Dim compteurBordereauxTransDetteAtms As Int32

            Dim cotisations2009 = CotisationCollection.Load(InterServices.Objets.Organisme.GetOrganisme("CRAEL"), New Annee(2009), True, AddressOf HandleBaseFormEvents)
            Dim cotisations2010 = CotisationCollection.Load(InterServices.Objets.Organisme.GetOrganisme("CRAEL"), New Annee(2010), True, AddressOf HandleBaseFormEvents)

            ' Contributions for both years must exist. Slips and ATM slips loaded later are not
            ' checked this way before their loops use them.
            If cotisations2009 Is Nothing OrElse cotisations2009.Count = 0 Then
                UserMessage.MessageCritical("Fin de traitement", "Aucune cotisation 2009 n'a été trouvée.")
                Exit Sub
            End If

            If cotisations2010 Is Nothing OrElse cotisations2010.Count = 0 Then
                UserMessage.MessageCritical("Fin de traitement", "Aucune cotisation 2010 n'a été trouvée.")
                Exit Sub
            End If

            Dim bordereaux2009 As BordereauCollection
            Dim bordereaux2010 As BordereauCollection

            Dim bordereauxAtm2009 As BordereauAtmCollection
            Dim bordereauxAtm2010 As BordereauAtmCollection

            ' Eléments pour le traitement des cotisations.
            Dim compteurCotisations = 0
            Dim compteurCotisationsFacture = 0

            CursorSetHourglass()

            ' Concaténation des deux listes puis modif
            Dim cotisations = CotisationCollection.NewInstance(cotisations2009)
            ' The 2010 contributions are added to a collection built from the 2009 ones, so one
            ' loop and one progress range cover both years.
            cotisations.Fill(False, cotisations2010)

            ' Gestion de la barre de progression.
            ProgressBarInitialize(cotisations.Count)

            For Each cotisation In cotisations

                compteurCotisationsTraitees += 1
                ProgressBarSetValue(compteurCotisationsTraitees)

                StatusSetInfo(FormIcons.Import, "Traitement de la cotisation n°{0} en cours ....", cotisation.IdComplementCotisation)

                ' Forçage de la regénération de la facture associée.
                cotisation.LockRegenererFacture()

                ' Recalcul des totaux associés
                cotisation.RecalculTotaux()

                ' Only summaries that report CVO data are saved. Every contribution still counts
                ' as processed, so the saved count can be lower than the total.
                If cotisation.BilanCvo IsNot Nothing AndAlso cotisation.BilanCvo.HasCvo Then

                    If cotisation.BilanCvo.SaveToDatabase Then

                        compteurCotisations += 1

                        ' Mise à jour de la facture associée.
                        If cotisation.Facture IsNot Nothing AndAlso cotisation.Facture.BilanCvo IsNot Nothing AndAlso cotisation.Facture.BilanCvo.HasCvo Then

                            ' The invoice's summary is saved only after the contribution's own
                            ' summary has been saved.
                            If cotisation.Facture.BilanCvo.SaveToDatabase Then
                                compteurCotisationsFacture += 1
                            Else
                                GoTo StopError
                            End If

                        End If
                    Else
                        GoTo StopError
                    End If

                End If

            Next

            ' Recalcul des totaux

            ' Chargement des bordereaux
            bordereaux2009 = BordereauCollection.Load(New Annee(2009), InterServices.Objets.Organisme.GetOrganisme("CRAEL"), True, AddressOf HandleBaseFormEvents)
            ' Slips are loaded only after every contribution has been handled, and the progress
            ' bar is re-sized to the merged slip list.
            bordereaux2010 = BordereauCollection.Load(New Annee(2010), InterServices.Objets.Organisme.GetOrganisme("CRAEL"), True, AddressOf HandleBaseFormEvents)

            ' Eléments pour le traitement des bordereaux.
            Dim compteurBordereaux = 0

            CursorSetHourglass()

            ' Concaténation des deux listes puis modif
            Dim bordereaux = BordereauCollection.NewInstance(bordereaux2009)
            bordereaux.Fill(False, bordereaux2010)

            ' Gestion de la barre de progression.
            ProgressBarInitialize(bordereaux.Count)

            For Each bordereau In bordereaux

                ' Slip totals are recomputed before the HasCvo test, so the test sees freshly
                ' calculated values.
                bordereau.CalculerTotaux()

                compteurBordereauxTraites += 1
                ProgressBarSetValue(compteurBordereauxTraites)
                StatusSetInfo(FormIcons.Import, "Traitement du bordereau {0} en cours ....", bordereau.LibelleNumeroBordereauComplet)

                If bordereau.BilanCvo IsNot Nothing AndAlso bordereau.BilanCvo.HasCvo Then

                    If bordereau.BilanCvo.SaveToDatabase Then
                        compteurBordereaux += 1
                    Else
                        GoTo StopError
                    End If

                End If

            Next

            ' Recalcul des bordereaux ATM
            bordereauxAtm2009 = BordereauAtmCollection.Load(New Annee(2009), InterServices.Objets.Organisme.GetOrganisme("CRAEL"), AddressOf HandleBaseFormEvents)
            bordereauxAtm2010 = BordereauAtmCollection.Load(New Annee(2010), InterServices.Objets.Organisme.GetOrganisme("CRAEL"), AddressOf HandleBaseFormEvents)

            ' Eléments pour le traitement des bordereaux ATM.

            Dim compteurBordereauxAtms = 0
            Dim compteurDetailsBordereauxAtms = 0

            CursorSetHourglass()

            ' Concaténation des deux listes puis modif
            Dim bordereauxAtms = BordereauAtmCollection.NewInstance(bordereauxAtm2009)
            bordereauxAtms.Fill(False, bordereauxAtm2010)

            ' Gestion de la barre de progression.
            ProgressBarInitialize(bordereauxAtms.Count)

            For Each bordereauAtm In bordereauxAtms

                compteurBordereauxAtmsTraites += 1
                ProgressBarSetValue(compteurBordereauxAtmsTraites)
                StatusSetInfo(FormIcons.Import, "Traitement du bordereau de reversement ATM {0} en cours ....", bordereauAtm.LibelleNumeroBordereauAtmComplet)

                ' Totals are recomputed before HasCvo is read, as in the slip phase.
                bordereauAtm.CalculerTotaux()

                If bordereauAtm.BilanCvo IsNot Nothing AndAlso bordereauAtm.BilanCvo.HasCvo Then

                    If bordereauAtm.BilanCvo.SaveToDatabase Then

                        compteurBordereauxAtms += 1

                        ' Details are visited only for ATM slips whose own summary saved. So
                        ' compteurDetailsTraites counts those details, not every detail in the
                        ' database.
                        If bordereauAtm.Details IsNot Nothing Then

                            For Each detailBordereauAtm In bordereauAtm.Details

                                compteurDetailsTraites += 1

                                If detailBordereauAtm.BilanCvo IsNot Nothing AndAlso detailBordereauAtm.BilanCvo.HasCvo Then

                                    If detailBordereauAtm.BilanCvo.SaveToDatabase Then
                                        compteurDetailsBordereauxAtms += 1
                                    Else
                                        GoTo StopError
                                    End If

                                End If

                            Next

                        End If

                    Else
                        GoTo StopError
                    End If

                End If

            Next

            ' Recalcul des bordereaux de transfert de dettes ATM
            StatusClearInfo()
            ' Status and progress are cleared before the debt-transfer phase. The earlier phases
            ' only re-size the bar.
            ProgressBarReset()

            ' Unlike the earlier phases, debt-transfer slips are loaded for the organisation with
            ' no year filter.
            Dim bordereauxtransDetteAtms = BordereauTransDetteAtmCollection.Load(InterServices.Objets.Organisme.GetOrganisme("CRAEL"), AddressOf HandleBaseFormEvents)
            Dim compteurBordereauxTransDetteAtm = 0

            CursorSetHourglass()

            ' Copie de la liste puis modif
            Dim bordereauxTransDetteAtm = BordereauTransDetteAtmCollection.NewInstance(bordereauxtransDetteAtms)

            ' Gestion de la barre de progression.
            ProgressBarInitialize(bordereauxTransDetteAtm.Count)

            For Each bordereauTransDetteAtm In bordereauxTransDetteAtm

                compteurBordereauxTransDetteAtms += 1
                ProgressBarSetValue(compteurBordereauxTransDetteAtms)

                StatusSetInfo(FormIcons.Import, "Traitement du bordereau de transfert de dettes ATM {0} en cours ....", bordereauTransDetteAtm.LibellePiece)
                bordereauTransDetteAtm.CalculerTotaux()

                If bordereauTransDetteAtm.BilanCvo IsNot Nothing AndAlso bordereauTransDetteAtm.BilanCvo.HasCvo Then

                    If bordereauTransDetteAtm.BilanCvo.SaveToDatabase Then
                        compteurBordereauxTransDetteAtm += 1
                    Else
                        GoTo StopError
                    End If

                End If

            Next

            StatusClearInfo()
            ProgressBarReset()

            ' The placeholders follow the argument order. For each line, the saved count comes
            ' before the visited total, e.g. {0} saved contribution summaries out of {2}
            ' contributions.
            UserMessage.MessageInformation("Fin de traitement", "Le traitement s'est terminée avec succès." & Environment.NewLine &
                                           "L'opération a mis à jour ou créé {0} bilans C.V.O et {1} bilans C.V.O (Facture) sur un total de {2} cotisations." & Environment.NewLine &
                                           "L'opération a mis à jour ou créé {3} bilans C.V.O sur un total de {4} bordereaux." & Environment.NewLine &
                                           "L'opération a mis à jour ou créé {5} bilans C.V.O sur un total de {6} reversements ATM." & Environment.NewLine &
                                           "L'opération a mis à jour ou créé {7} bilans C.V.O sur un total de {8} détails de reversements ATM." & Environment.NewLine &
                                           "L'opération a mis à jour ou créé {9} bilans C.V.O sur un total de {10} transferts de dettes ATM.",
                                           compteurCotisations,
                                           compteurCotisationsFacture,
                                           compteurCotisationsTraitees,
                                           compteurBordereaux,
                                           compteurBordereauxTraites,
                                           compteurBordereauxAtms,
                                           compteurBordereauxAtmsTraites,
                                           compteurDetailsBordereauxAtms,
                                           compteurDetailsTraites,
                                           compteurBordereauxTransDetteAtm,
                                           compteurBordereauxTransDetteAtms)

            ' Without this exit, a successful run would fall through to StopError and also show
            ' the error message.
            Exit Sub

StopError:

            StatusClearInfo()
            ProgressBarReset()

            UserMessage.MessageCritical("Fin de traitement", "Une erreur s'est produite dans le traitement.")

        End Sub

        ''' <summary>
        ''' Recomputes the IBAN of every direct-debit authorisation and saves each valid one
        ''' straight away.
        ''' </summary>
        Private Sub Traitement7()

            Dim autorisations = AdhesionPrelAutoCollection.Load(False, AddressOf HandleBaseFormEvents)

            If autorisations Is Nothing OrElse autorisations.Count = 0 Then
                UserMessage.MessageCritical("Fin de traitement", "Aucune autorisation de prélèvement n'a été trouvée.")
                Exit Sub
            End If

            CursorSetHourglass()

            ' Gestion de la barre de progression.
            ProgressBarInitialize(autorisations.Count)

            Dim compteurTraitement = 0
            Dim nombreMisesAJour = 0

            For Each autorisation In autorisations

                compteurTraitement += 1
                ProgressBarSetValue(compteurTraitement)
                StatusSetInfo(FormIcons.Processing, "Traitement de l'autorisation n°{0} en cours ....", autorisation.IdAdhesion)

                ' The IBAN is computed before Validate, so validation checks the new value.
                autorisation.CalculeIban()

                ' Authorisations that fail validation are skipped without a message. They are not
                ' saved or counted, and the loop goes on.
                If autorisation.Validate() Then

                    If autorisation.SaveToDatabase() Then
                        nombreMisesAJour += 1
                    Else
                        ' A failed save stops the loop. Authorisations saved earlier in this run
                        ' stay saved.
                        GoTo StopError
                    End If

                End If

            Next

            StatusClearInfo()
            ProgressBarReset()

            ' {0} is the number saved and {1} is the number loaded. The difference is the number
            ' of authorisations that failed validation.
            UserMessage.MessageInformation("Fin de traitement", "Le traitement s'est terminée avec succès." & Environment.NewLine &
                                           "L'opération a mis à jour {0} autorisations sur {1}.", nombreMisesAJour, autorisations.Count)

            Exit Sub

StopError:

            StatusClearInfo()
            ProgressBarReset()

            UserMessage.MessageCritical("Fin de traitement", "Une erreur s'est produite dans le traitement.")

        End Sub

        ''' <summary>
        ''' Recomputes the totals of every slip and saves each valid one on its own, following the
        ''' same pattern as the IBAN job.
        ''' </summary>
        Private Sub Traitement8()

            ' This is the single-flag Load overload, not the year-and-organisation form used in
            ' the CVO job, so it loads slips without those filters.
            Dim bordereaux = BordereauCollection.Load(False, AddressOf HandleBaseFormEvents)

            If bordereaux Is Nothing OrElse bordereaux.Count = 0 Then
                UserMessage.MessageCritical("Fin de traitement", "Aucun bordereau n'a été trouvé.")
                Exit Sub
            End If

            CursorSetHourglass()

            ' Gestion de la barre de progression.
            ProgressBarInitialize(bordereaux.Count)

            Dim compteurTraitement = 0
            Dim nombreMisesAJour = 0

            For Each bordereau In bordereaux

                compteurTraitement += 1
                ProgressBarSetValue(compteurTraitement)
                StatusSetInfo(FormIcons.Processing, "Traitement du bordereau n°{0} en cours ....", bordereau.IdBordereau)

                ' Recalcul des totaux.
                bordereau.CalculerTotaux()

                ' Totals are recomputed before validation. Invalid slips are skipped and not
                ' counted, while a failed save aborts the rest.
                If bordereau.Validate() Then

                    If bordereau.SaveToDatabase() Then
                        nombreMisesAJour += 1
                    Else
                        GoTo StopError
                    End If

                End If

            Next

            StatusClearInfo()
            ProgressBarReset()

            UserMessage.MessageInformation("Fin de traitement", "Le traitement s'est terminée avec succès." & Environment.NewLine &
                                           "L'opération a mis à jour {0} bordereaux sur {1}.", nombreMisesAJour, bordereaux.Count)
            ' Without this exit, a successful run would also fall into StopError.
            Exit Sub

StopError:

            StatusClearInfo()
            ProgressBarReset()

            UserMessage.MessageCritical("Fin de traitement", "Une erreur s'est produite dans le traitement.")

        End Sub

        ''' <summary>
        ''' Moves authorisation start and end dates that lie in the future back by one year, then
        ''' saves only the changed authorisations in one batch.
        ''' </summary>
        Private Sub Traitement9()

            Dim autorisations = AdhesionPrelAutoCollection.Load(False, AddressOf HandleBaseFormEvents)

            If autorisations Is Nothing OrElse autorisations.Count = 0 Then
                UserMessage.MessageCritical("Fin de traitement", "Aucune autorisation de prélèvement n'a été trouvée.")
                Exit Sub
            End If

            CursorSetHourglass()

            ' Gestion de la barre de progression.
            ProgressBarInitialize(autorisations.Count)

            Dim compteurTraitement As Int32
            Dim autorisationsTraitees = AdhesionPrelAutoCollection.NewInstance

            For Each autorisation In autorisations

                compteurTraitement += 1
                ProgressBarSetValue(compteurTraitement)
                StatusSetInfo(FormIcons.Import, "Traitement de l'autorisation n°{0} en cours ....", autorisation.IdAdhesion)

                ' Only the date parts are compared, so a date equal to today is left alone. Each
                ' run shifts a date by one year only. A date more than a year ahead stays in the
                ' future after one run.
                If autorisation.DateDebutAutorisation.Date > Date.Now.Date Then
                    ' AddYears moves 29 February to 28 February when the earlier year is not a
                    ' leap year.
                    autorisation.DateDebutAutorisation = autorisation.DateDebutAutorisation.AddYears(-1)
                End If

                ' An end date equal to the default Date value means no end date, so it is never
                ' shifted.
                If autorisation.DateFinAutorisation <> Nothing Then
                    If autorisation.DateFinAutorisation.Date > Date.Now.Date Then
                        autorisation.DateFinAutorisation = autorisation.DateFinAutorisation.AddYears(-1)
                    End If
                End If

                ' IsDirty picks out only the authorisations changed by the two shifts above, so
                ' unchanged ones are not saved again.
                If autorisation.IsDirty Then
                    autorisationsTraitees.Add(autorisation)
                End If

            Next

            ' The reported count is the size of the batch, which is every changed authorisation.
            ' It is shown only when the batch save succeeds.
            If autorisationsTraitees.SaveToDatabase Then

                StatusClearInfo()
                ProgressBarReset()

                UserMessage.MessageInformation("Fin de traitement", "Le traitement s'est terminée avec succès." & Environment.NewLine &
                                               "L'opération a mis à jour {0} autorisations sur les {1} autorisations existantes.", autorisationsTraitees.Count, autorisations.Count)

            Else

                StatusClearInfo()
                ProgressBarReset()

                UserMessage.MessageCritical("Fin de traitement", "Une erreur s'est produite dans le traitement.")

            End If

        End Sub

#End Region

    End Class

End Namespace
