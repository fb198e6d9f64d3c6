' Moves the 2013 invoices and their contribution complements from organisme CRAEL to CARAE, using
' one database transaction per run and rolling everything back on the first failed save. The
' active-contribution run (Annule=0) first clones each contribution type and each payment slip
' into CARAE. It keeps these in dictionaries keyed by the old IDs, replaces each value with the
' new object, and then rewrites every invoice, its article tariffs and its edition history against
' those new objects. The closed-contribution run (Annule=1) rewrites invoices the same way but
' looks up an existing CARAE type instead of cloning one. The last process chains several steps
' that share one worker and one transaction, and commits only if each of them returns True.
Imports System.Collections.Generic
Imports System.Linq
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Extensions
Imports GallaTor.Objets
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports GallaTor.UI.Core
Imports GallaTor.Winforms.Krypton.Forms
Imports Lordaren.Facturation.Editions
Imports Lordaren.Facturation.Objets
Imports Lordaren.InterServices.Data
Imports Lordaren.InterServices.Objets

Namespace Forms.Maintenance
    Partial Public NotInheritable Class DiversTraitements
        Inherits BaseForm

#Region "Traitement 12 - Basculement des cotisations actives"

        ''' <summary>
        ''' Returns True only after the transaction is committed; every failed save jumps to
        ''' Exit_Function, which rolls back and shows a generic error. The phase order matters:
        ''' types must be cloned and saved before slips, because new slips take their type from the
        ''' already-replaced dictionary values. Both must exist before invoices are updated with the
        ''' new IDs. The optional preSql statements run first, inside the same transaction, and
        ''' their results are not checked.
        ''' </summary>
        Private Function Traitement12_BasculementCotisationsActives(ByVal preSql As IList(Of String)) As Boolean
            Dim success = False

            Dim idb = InterServicesDataWorker.NewInstance
            ' Every ExecuteNonQuery and GetDataTable call below goes through this worker, so the
            ' raw UPDATE statements are committed or rolled back together.
            Dim transactionId = idb.BeginTransaction

            CursorSetHourglass()

            StatusSetInfo(GallaTor.UI.Core.FormIcons.Processing, "Recherche des cotisations actives")

            If preSql IsNot Nothing AndAlso preSql.Count <> 0 Then
                For Each sql As String In preSql
                    idb.ExecuteNonQuery(System.Data.CommandType.Text, sql)
                Next
            End If

            Dim sql1 = "SELECT cot.* "
            sql1 &= "FROM dbo.FAC_FACTURE fa "
            sql1 &= "INNER JOIN dbo.FAC_COMPL_COTISATION cot ON fa.CdComplCotisation = cot.IdComplCotisation "
            sql1 &= "WHERE (fa.CdOrganisme='CRAEL' AND fa.Annee='13' AND fa.CdMuseTitre IS NULL AND fa.Annule=0);"
            ' Keeps only complements of non-cancelled 2013 CRAEL invoices with no CdMuseTitre;
            ' Fill turns the rows into contribution objects whose Facture, Paiements and
            ' TypeCotisation are then navigated.
            Dim dt1 = idb.GetDataTable(AddressOf HandleBaseFormEvents, CommandType.Text, sql1)
            Dim col1 = CotisationCollection.NewInstance
            col1.Fill(True, dt1)

            StatusSetInfo(GallaTor.UI.Core.FormIcons.Processing, "Recherche des liaisons")

            Dim typeCotisations = New Dictionary(Of Integer, TypeCotisation)
            Dim bordereaux = New Dictionary(Of Integer, Bordereau)
            Dim paiements = New Dictionary(Of Integer, Paiement)

            ' Gathers each distinct type, payment and slip reachable from the selected
            ' contributions; the ContainsKey checks keep the first object seen, so ten invoices
            ' paid on one slip yield a single slip entry.
            For Each cot In col1
                If cot.TypeCotisation IsNot Nothing Then
                    If Not typeCotisations.ContainsKey(cot.CodeTypeCotisation) Then
                        typeCotisations.Add(cot.CodeTypeCotisation, cot.TypeCotisation)
                    End If
                End If

                ' Payments are keyed by IdPaiement so a payment is moved once even if reached
                ' through several contributions.
                If cot.Facture.Paiements.Count <> 0 Then
                    For Each paie In cot.Facture.Paiements
                        If Not paiements.ContainsKey(paie.IdPaiement) Then
                            paiements.Add(paie.IdPaiement, paie)
                        End If

                        If paie.Bordereau IsNot Nothing Then
                            If Not bordereaux.ContainsKey(paie.CodeBordereau) Then
                                bordereaux.Add(paie.CodeBordereau, paie.Bordereau)
                            End If
                        End If
                    Next
                End If
            Next

            StatusSetInfo(GallaTor.UI.Core.FormIcons.Processing, "Création des nouvelles liaisons")

            ' Iterates over a copy of the keys because the loop body replaces the value stored
            ' under each key.
            For Each id In typeCotisations.Keys.ToList
                Dim oldType = typeCotisations(id)

                ' Every setting of the old type is copied field by field; only the organisme
                ' becomes CARAE, and the prestation and article tariffs are re-resolved within
                ' CARAE.
                Dim newType = New TypeCotisation()
                newType.Campagne = oldType.Campagne
                newType.Espece = oldType.Espece
                newType.Organisme = Organisme.GetOrganisme("CARAE")
                newType.TauxMinRemiseNotifElectronique = oldType.TauxMinRemiseNotifElectronique
                newType.AvecRemiseNotifElectronique = oldType.AvecRemiseNotifElectronique
                newType.MinimumNombreBovins = oldType.MinimumNombreBovins
                newType.MaximumNombreBovins = oldType.MaximumNombreBovins
                newType.Libelle = oldType.Libelle
                newType.ModeSelection = oldType.ModeSelection
                newType.DepartementSelection = oldType.DepartementSelection
                newType.SousTypeCotisation = oldType.SousTypeCotisation
                newType.AvecRemboursementN98 = oldType.AvecRemboursementN98
                newType.FranchiseRemboursementN98 = oldType.FranchiseRemboursementN98
                newType.DateRechercheActifOC = oldType.DateRechercheActifOC
                newType.OnlyActifsDateJourTraitement = oldType.OnlyActifsDateJourTraitement
                newType.AvecForfaitNotificationElectronique = oldType.AvecForfaitNotificationElectronique
                newType.AvecCotisationCpb = oldType.AvecCotisationCpb
                newType.AvecDocumentCirculationOC = oldType.AvecDocumentCirculationOC
                newType.AvecForfaitElevageVolaille = oldType.AvecForfaitElevageVolaille
                newType.AvecDetailVolaille = oldType.AvecDetailVolaille
                newType.AvecFactBouclesN10 = oldType.AvecFactBouclesN10
                newType.AvecFactBouclesR2Elec = oldType.AvecFactBouclesR2Elec
                newType.NombreBovinsArrondi = oldType.NombreBovinsArrondi
                newType.AvecArticleFacultatif = oldType.AvecArticleFacultatif
                newType.TitreArticleFacultatif = oldType.TitreArticleFacultatif

                newType.Prestation = Prestation.GetPrestation(newType.Organisme, oldType.Prestation.CodePrestation)

                ' Articles are recreated in their original IdTypeCotisationArticle order, with
                ' CARAE tariffs loaded as of the first day of the old type's campaign.
                For Each art In From a In oldType.Articles Order By a.IdTypeCotisationArticle

                    ' Example: on a type whose species is BO, an article billed under
                    ' IPGOC/FORF_ELEV is re-tariffed as IPGBO/FORF_ELEVA; every other article
                    ' keeps its category and reference and only changes organisme.
                    Dim typeCateg = art.TarifArticle.CodeCategorie
                    Dim typeRef = art.TarifArticle.CodeReference
                    ' pour CARAE, il s'agit de forfait à l'origine sur le GO_BO avec catagorie=IPGOC et Ref=FORF_ELEV
                    If newType.Espece.ValRef = "BO" And typeCateg = "IPGOC" And typeRef = "FORF_ELEV" Then
                        typeCateg = "IPGBO"
                        typeRef = "FORF_ELEVA"
                    End If

                    Dim a = New TypeCotisationArticle()
                    a.ModeDecompte = art.ModeDecompte
                    a.TarifArticle = Objets.TarifArticle.Load(oldType.Campagne.PremierJour, "CARAE", typeCateg, typeRef)
                    a.QuantiteFixe = art.QuantiteFixe
                    a.Facultatif = art.Facultatif
                    newType.Articles.Add(a)
                Next

                ' Saving and then reloading gives the new type its database ID, which the invoice
                ' UPDATE later writes as CdTypeCotisation. Storing it back under the old ID lets a
                ' lookup by a contribution's current CodeTypeCotisation find its replacement.
                If Not newType.SaveToDatabase Then GoTo Exit_Function
                If Not newType.Reload Then GoTo Exit_Function

                typeCotisations(id) = newType
            Next

            For Each id In bordereaux.Keys.ToList
                Dim newBdtx = New Bordereau()
                Dim oldBdtx = bordereaux(id)
                ' A validated slip aborts the whole run: its specific message is shown, then the
                ' generic error and rollback at Exit_Function.
                If oldBdtx.HasValidation Then
                    UserMessage.MessageCritical("Bordereau validé !", "Le bordereau {0} ne peut être transféré car il est validé. Veuillez d'abord ôter la validation.", oldBdtx.LibelleNumeroBordereauComplet)
                    GoTo Exit_Function
                End If

                newBdtx.AnneeComptable = oldBdtx.AnneeComptable
                newBdtx.TypeBordereau = oldBdtx.TypeBordereau
                newBdtx.DateEmission = oldBdtx.DateEmission
                ' The new slip copies the accounting year, slip type, emission date and sort mode,
                ' and only the organisme and contribution type change.
                newBdtx.Organisme = Organisme.GetOrganisme("CARAE")
                ' The slip's type must be among the types collected from the selected invoices,
                ' otherwise the whole run is cancelled.
                Dim bdtxType As TypeCotisation = Nothing
                If Not typeCotisations.TryGetValue(oldBdtx.CodeTypeCotisation, bdtxType) Then GoTo Exit_Function
                newBdtx.TypeCotisation = bdtxType
                newBdtx.ModeTri = oldBdtx.ModeTri

                ' Moves to the new slip every collected payment whose CodeBordereau points at the
                ' old slip.
                For Each paie In paiements.Values
                    If paie.CodeBordereau = oldBdtx.IdBordereau Then
                        ' Il faut mettre à 0, car l'affectation du bordereau ajoute le paiement à la collection du bordereau
                        paie.CodeBordereau = 0
                        newBdtx.Paiements.Add(paie)
                    End If
                Next

                ' Totals are computed only after a first save with the payments attached, then
                ' persisted by a second save; the slip is reloaded before it replaces the old one
                ' in the dictionary.
                If Not newBdtx.SaveToDatabase Then GoTo Exit_Function
                newBdtx.CalculerTotaux()
                If Not newBdtx.SaveToDatabase Then GoTo Exit_Function
                If Not newBdtx.Reload Then GoTo Exit_Function

                bordereaux(id) = newBdtx
            Next

            StatusSetInfo(GallaTor.UI.Core.FormIcons.Processing, "Basculement des cotisations actives")
            ProgressBarInitialize(col1.Count)
            Dim pv = 1

            ' For each invoice, the organisme, prestation and type are rewritten by direct SQL,
            ' and the contribution is then reloaded so its Facture and articles reflect CARAE
            ' before their tariffs are replaced.
            For Each cot In col1
                ' The prestation is looked up in CARAE by the same CodePrestation the contribution
                ' currently uses.
                Dim newPrest = Objets.Prestation.GetPrestation(Organisme.GetOrganisme("CARAE"), cot.Prestation.CodePrestation)
                ' Uses the contribution's old type code, which is still in memory here because the
                ' reload comes only after the UPDATE statements.
                Dim newType = typeCotisations(cot.CodeTypeCotisation)

                If Not idb.ExecuteNonQuery(CommandType.Text, "UPDATE dbo.FAC_FACTURE SET CdOrganisme='CARAE', CdPrestation={0} WHERE IdFacture={1};".ToFormatInvariant(newPrest.IdPrestation, cot.Facture.IdFacture)).Success Then GoTo Exit_Function
                If Not idb.ExecuteNonQuery(CommandType.Text, "UPDATE dbo.FAC_COMPL_COTISATION SET CdOrganisme='CARAE', CdTypeCotisation={0} WHERE IdComplCotisation={1};".ToFormatInvariant(newType.IdTypeCotisation, cot.IdComplementCotisation)).Success Then GoTo Exit_Function

                If Not cot.Reload Then GoTo Exit_Function

                Dim fact = cot.Facture
                For Each art In fact.Articles
                    Dim typeCateg = art.TarifArticle.CodeCategorie
                    Dim typeRef = art.TarifArticle.CodeReference
                    ' pour CARAE, il s'agit de forfait à l'origine sur le GO_BO avec catagorie=IPGOC et Ref=FORF_ELEV
                    If newType.Espece.ValRef = "BO" And typeCateg = "IPGOC" And typeRef = "FORF_ELEV" Then
                        typeCateg = "IPGBO"
                        typeRef = "FORF_ELEVA"
                    End If

                    ' Invoice article tariffs are resolved at the invoice's value date, unlike the
                    ' type articles, which use the campaign's first day; the same IPGOC/FORF_ELEV
                    ' substitution is applied first.
                    Dim tarif = Objets.TarifArticle.Load(fact.DateValeur, "CARAE", typeCateg, typeRef)
                    art.TarifArticle = tarif
                    If Not art.SaveToDatabase Then GoTo Exit_Function
                Next

                If cot.Editions IsNot Nothing Then
                    For Each ed In cot.Editions
                        ' Each edition history entry is reloaded by ID and moved to CARAE with its
                        ' model code offset by 20000, so model 15 becomes 20015.
                        Dim newEd = EditHistoFact.Load(ed.Id)
                        newEd.CodeOrganisme = "CARAE"
                        newEd.CodeModele += 20000
                        If Not newEd.SaveToDatabase Then GoTo Exit_Function
                    Next
                End If

                ' The contribution is saved and reloaded before DeterminerPrelevementAuto, so the
                ' automatic direct debit is decided on the updated CARAE data, and is then saved
                ' again.
                If Not cot.SaveToDatabase() Then GoTo Exit_Function
                cot.Reload()

                ' Détermination du prélèvement auto
                cot.DeterminerPrelevementAuto()
                If Not cot.SaveToDatabase() Then GoTo Exit_Function

                ProgressBarSetValue(pv)
                pv += 1
            Next

            ' Clears the progress bar once every contribution has been processed.
            ProgressBarReset()

            StatusSetInfo(GallaTor.UI.Core.FormIcons.Processing, "Suppression des bordereaux superflus")
            ' Old slips are reloaded by their original IDs. Once their payments have moved to the
            ' new slips, a slip with none left is deleted, while an old slip that still has
            ' payments is kept.
            For Each id In bordereaux.Keys.ToList()
                Dim bord = Bordereau.Load(id)
                If bord.Paiements.Count = 0 Then
                    If Not bord.Delete Then GoTo Exit_Function
                    If Not bord.SaveToDatabase Then GoTo Exit_Function
                End If
            Next

            StatusSetInfo(GallaTor.UI.Core.FormIcons.Disquette, "Validation de la transaction")
            ' The commit happens only after every phase has succeeded; the jump to
            ' Exit_With_Success then skips the rollback block.
            idb.CommitTransaction(transactionId)

            success = True
            GoTo Exit_With_Success

' Reached by any failed step; rolls back everything done through idb in this run and reports
' failure to the caller.
Exit_Function:

            StatusSetInfo(GallaTor.UI.Core.FormIcons.CroixRouge, "Annulation de la transaction")
            idb.RollbackTransaction(transactionId)
            GallaTor.UI.Core.UserMessage.MessageCritical("Erreur de sauvegarde", "Une erreur s'est produite lors de la sauvegarde. Le processus de maintenance va s'arrêter.")
            success = False

' Both paths end here, so the status bar and the cursor are restored whether the run succeeded or
' not.
Exit_With_Success:

            ResetAllStatusInfo()
            CursorSetDefaut()

            Return success
        End Function

#End Region

#Region "Traitement 13 - Basculement des cotisations cloturées"

        ''' <summary>
        ''' Runs the closed-contribution transfer with no pre-SQL; the completion message appears
        ''' only on success, because a failure has already shown its own error.
        ''' </summary>
        Private Sub Traitement13()
            Dim ok = Traitement13_BasculementCotisationsCloturees(Nothing)

            If ok Then
                UserMessage.MessageInformation("Fin de maintenance", "L'opération de maintenance est terminée")
            End If
        End Sub

        ''' <summary>
        ''' Repeats the invoice-rewriting phase of the active-contribution run for cancelled 2013
        ''' CRAEL invoices (Annule=1), without cloning types, moving slips or deleting anything.
        ''' </summary>
        Private Function Traitement13_BasculementCotisationsCloturees(ByVal preSql As IList(Of String)) As Boolean
            Dim success = False

            Dim idb = InterServicesDataWorker.NewInstance
            Dim transactionId = idb.BeginTransaction

            CursorSetHourglass()

            StatusSetInfo(GallaTor.UI.Core.FormIcons.Processing, "Recherche des cotisations cloturées")

            If preSql IsNot Nothing AndAlso preSql.Count <> 0 Then
                For Each sql As String In preSql
                    idb.ExecuteNonQuery(System.Data.CommandType.Text, sql)
                Next
            End If

            Dim sql1 = "SELECT cot.* "
            sql1 &= "FROM dbo.FAC_FACTURE fa "
            sql1 &= "INNER JOIN dbo.FAC_COMPL_COTISATION cot ON fa.CdComplCotisation = cot.IdComplCotisation "
            sql1 &= "WHERE (fa.CdOrganisme='CRAEL' AND fa.Annee='13' AND fa.CdMuseTitre IS NULL AND fa.Annule=1);"
            Dim dt1 = idb.GetDataTable(AddressOf HandleBaseFormEvents, CommandType.Text, sql1)
            Dim col1 = CotisationCollection.NewInstance
            col1.Fill(True, dt1)

            StatusSetInfo(GallaTor.UI.Core.FormIcons.Processing, "Basculement des cotisations cloturées")
            ProgressBarInitialize(col1.Count)
            Dim pv = 1

            For Each cot In col1
                Dim newPrest = Objets.Prestation.GetPrestation(Organisme.GetOrganisme("CARAE"), cot.Prestation.CodePrestation)
                ' Uses an existing CARAE type matched on the contribution's year, species and
                ' sub-type with no department, rather than a clone of the old type.
                Dim newType = TypeCotisation.Load(cot.Annee, cot.CodeEspece, "CARAE", Departement.Aucun, cot.CodeSousTypeCotisation)

                If Not idb.ExecuteNonQuery(CommandType.Text, "UPDATE dbo.FAC_FACTURE SET CdOrganisme='CARAE', CdPrestation={0} WHERE IdFacture={1};".ToFormatInvariant(newPrest.IdPrestation, cot.Facture.IdFacture)).Success Then GoTo Exit_Function
                If Not idb.ExecuteNonQuery(CommandType.Text, "UPDATE dbo.FAC_COMPL_COTISATION SET CdOrganisme='CARAE', CdTypeCotisation={0} WHERE IdComplCotisation={1};".ToFormatInvariant(newType.IdTypeCotisation, cot.IdComplementCotisation)).Success Then GoTo Exit_Function

                If Not cot.Reload Then GoTo Exit_Function

                Dim fact = cot.Facture
                For Each art In fact.Articles
                    Dim typeCateg = art.TarifArticle.CodeCategorie
                    Dim typeRef = art.TarifArticle.CodeReference
                    ' pour CARAE, il s'agit de forfait à l'origine sur le GO_BO avec catagorie=IPGOC et Ref=FORF_ELEV
                    If newType.Espece.ValRef = "BO" And typeCateg = "IPGOC" And typeRef = "FORF_ELEV" Then
                        typeCateg = "IPGBO"
                        typeRef = "FORF_ELEVA"
                    End If

                    Dim tarif = Objets.TarifArticle.Load(fact.DateValeur, "CARAE", typeCateg, typeRef)
                    art.TarifArticle = tarif
                    If Not art.SaveToDatabase Then GoTo Exit_Function
                Next

                If cot.Editions IsNot Nothing Then
                    For Each ed In cot.Editions
                        Dim newEd = EditHistoFact.Load(ed.Id)
                        newEd.CodeOrganisme = "CARAE"
                        ' Applies the same 20000 model-code offset as the active-contribution
                        ' transfer.
                        newEd.CodeModele += 20000
                        If Not newEd.SaveToDatabase Then GoTo Exit_Function
                    Next
                End If

                ' Saved, reloaded and saved again around DeterminerPrelevementAuto, in the same
                ' order as for active contributions.
                If Not cot.SaveToDatabase() Then GoTo Exit_Function
                cot.Reload()

                ' Détermination du prélèvement auto
                cot.DeterminerPrelevementAuto()
                If Not cot.SaveToDatabase() Then GoTo Exit_Function


                ProgressBarSetValue(pv)
                pv += 1
            Next

            ProgressBarReset()

            StatusSetInfo(GallaTor.UI.Core.FormIcons.Disquette, "Validation de la transaction")
            ' Reached only when every contribution has been transferred; a single failure rolls
            ' back all of them.
            idb.CommitTransaction(transactionId)

            success = True
            GoTo Exit_With_Success

Exit_Function:

            StatusSetInfo(GallaTor.UI.Core.FormIcons.CroixRouge, "Annulation de la transaction")
            idb.RollbackTransaction(transactionId)
            GallaTor.UI.Core.UserMessage.MessageCritical("Erreur de sauvegarde", "Une erreur s'est produite lors de la sauvegarde. Le processus de maintenance va s'arrêter.")
            success = False

Exit_With_Success:

            ResetAllStatusInfo()
            CursorSetDefaut()

            Return success
        End Function

#End Region

#Region "Traitement 14"

        Private Sub Traitement14()
            ' - récupérer tous les types de cotisations actifs aux marché tiers
            '       - pour chacun des types de cotisation, créer un nouveau type de cotisation dans un autre organisme pour traiter le règlement à l'ATM
            '           - forcer le mode prélèvement auto à OUI
            '           - changer l'article de cotisation : mettre un article MO0 pour un montant 0. (pas de quantité)
            '       - récupérer tous les types de cotisations actifs qui ont déjà répercuté ou pris en compte lors de la sélection des OC
            '           - pour chaque type de cotisation récupéré, reporter la marque de transfert le CdTypeCotisation dans la table des cotisations rattachées au type de cotisation principal

            Dim idb = InterServicesDataWorker.NewInstance
            ' All four steps receive this worker, so their work shares one transaction. AndAlso
            ' stops at the first step returning False, and the rollback then undoes whatever the
            ' earlier steps wrote.
            Dim transactionId = idb.BeginTransaction

            If Traitement14_CreationTypeCotisationTransfertATM(idb) AndAlso
                Traitement14_RattachementCotisationATM(idb) AndAlso
                Traitement14_NettoyageRestes(idb) AndAlso
                Traitement14_Divers(idb) Then
                idb.CommitTransaction(transactionId)
                UserMessage.MessageInformation("Fin de maintenance", "L'opération de maintenance est terminée")
            Else
                idb.RollbackTransaction(transactionId)
                UserMessage.MessageWarning("Maintenance annulée", "L'opération de maintenance est annulée suite à une erreur dans le traitement")
            End If
        End Sub

        ''' <summary>
        ''' Returns False, after showing a critical message, when no type is found or any creation
        ''' fails; the caller treats either case as a reason to roll back.
        ''' </summary>
        Private Function Traitement14_CreationTypeCotisationTransfertATM(ByVal db As InterServicesDataWorker) As Boolean

            ' DISTINCT returns each type once, even when many contributions transferred to the ATM
            ' share it.
            Dim dt = db.GetDataTable(AddressOf HandleBaseFormEvents, CommandType.Text, "SELECT DISTINCT t.* FROM dbo.V_FAC_FACTURE_COTISATION c INNER JOIN dbo.FAC_TYPE_COTISATION t ON (c.CdTypeCotisation = t.IdTypeCotisation) WHERE c.CdTransfertDetteAtm IS NOT NULL;")
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then
                UserMessage.MessageCritical("Erreur de chargement", "Le chargement des types de cotisation transférés à l'ATM n'a retourné aucune ligne.")
                Return False
            End If

            Dim col = TypeCotisationCollection.NewInstance
            col.Fill(True, dt)

            ' Stops at the first type whose CreateTypeCotisationPourTransfertAtm call fails and
            ' reports its IdTypeCotisation; types created before it are undone only by the
            ' caller's rollback.
            For Each type In col
                If Not type.CreateTypeCotisationPourTransfertAtm Then
                    UserMessage.MessageCritical("Erreur", "Une erreur s'est produite dans la création du type de cotisation rattaché au type de cotisation principal (ID : {0}).", type.IdTypeCotisation)
                    Return False
                End If
            Next

            Return True
        End Function

#End Region

    End Class
End Namespace
