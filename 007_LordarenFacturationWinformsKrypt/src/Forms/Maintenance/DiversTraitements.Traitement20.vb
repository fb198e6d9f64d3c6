Imports Lordaren.Facturation.Core
Imports Lordaren.Facturation.Objets
Imports GallaTor.Data
Imports GallaTor.Objets.Core
Imports Lordaren.InterServices.Core
Imports Lordaren.InterServices.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Extensions
Imports GallaTor.Extensions.Collections
Imports GallaTor.UI.Core
Imports GallaTor.UI.Winforms
Imports GallaTor.Winforms.Krypton.Forms
Imports Lordaren.Core.Extensions
Imports Lordaren.UI.Winforms
Imports Lordaren.UI.Winforms.Core
Imports ComponentFactory.Krypton.Navigator
Imports Lordaren.Facturation.Core.Krypton

Namespace Forms.Maintenance
    Partial Public NotInheritable Class DiversTraitements
        Inherits BaseForm

#Region "Traitement20"

        ''' <summary>
        ''' Phase 3/5 for one invoice, inside its own transaction. It rebuilds deductions, payments
        ''' and totals from the current data, then resets the title sync.
        ''' </summary>
        Private Sub Traitement20_TraiterFactureBellemex(ByVal db As InterServicesDataWorker, ByVal factId As Integer)
            ' Je prends un identifiant de transaction
            Dim tranId As Guid = db.BeginTransaction()

            StatusSetInfo(FormIcons.Processing, "Phase 3/5 - Traitement de la facture n°{0} en cours ...", factId)
            ' The invoice row and its payments are loaded before the DELETE. tblPaie stays the
            ' only source for rebuilding the payments afterwards.
            Try

                ' Je charge la ligne actuelle
                Dim dRowFacture As DataRow = db.GetDataRow(CommandType.Text, "SELECT * FROM dbo.FAC_FACTURE WHERE IdFacture={0};".ToFormatInvariant(factId))

                ' Je charge la liste des paiements actuelle
                Dim tblPaie As DataTable = db.GetDataTable(CommandType.Text, "SELECT * FROM dbo.FAC_PAIEMENT WHERE CdFacture={0};".ToFormatInvariant(factId))

                ' Je supprime les paiements actuels
                If db.ExecuteNonQuery(CommandType.Text, "DELETE FROM dbo.FAC_PAIEMENT WHERE CdFacture={0};".ToFormatInvariant(factId)).Success = False Then
                    db.RollbackTransaction(tranId)
                    Return
                End If

                ' Je traite les cas particulier
                If Traitement20_CasParticulers(factId, db) = False Then
                    ' This must run before Facture.Load, so that deductions removed here are not
                    ' part of the loaded invoice.
                    db.RollbackTransaction(tranId)
                    Return
                End If

                ' Je charge la facture
                Dim fact As Facture = Facture.Load(factId)

                ' Je recalcule les diminutions
                fact.RecalculTotaux()

                ' Je boucle sur les diminutions
                For Each diminution As Diminution In fact.Diminutions
                    ' The CVO species code picks which invoice total the deduction is aligned on.
                    ' Totals were recalculated just above, so these values reflect the current
                    ' articles.
                    Select Case diminution.EspeceCvo
                        Case "B"
                            ' J'ajuste la diminution
                            diminution.MajDiminution(fact.CvoBovin)
                        Case "BF"
                            ' J'ajuste la diminution
                            diminution.MajDiminution(fact.CvoForfaitBovin)
                        Case "O"
                            ' J'ajuste la diminution
                            diminution.MajDiminution(fact.CvoOvin)
                        Case "C"
                            ' J'ajuste la diminution
                            diminution.MajDiminution(fact.CvoCaprin)
                        Case "ZF"
                            ' J'ajuste la diminution
                            diminution.MajDiminution(fact.CvoForfaitOC)
                        Case Else
                            ' An unknown code stops the whole invoice. The Catch below shows the
                            ' exception and rolls the transaction back.
                            Throw New InvalidOperationException("L'espèce CVO '{0}' n'est pas pris en charge.".ToFormatInvariant(diminution.EspeceCvo))
                    End Select

                    ' J'enregistre les modifications
                    If diminution.SaveToDatabase() = False Then
                        ' Erreur : j'annule la transaction
                        db.RollbackTransaction(tranId)
                        Return
                    End If
                Next

                ' Je recalcule les totaux de la facture
                fact.RecalculTotaux()

                ' Je calcul la différence de TTC avec la Ligne de Base
                Dim diffNet As New Montant()
                ' dRowFacture was read before any change, so these differences are exactly what
                ' the corrections changed. For example, a stored NetTTC of 100.00 and a
                ' recalculated one of 120.00 give a diffNet.Ttc of 20.00.
                diffNet.HT = fact.Net.HT - CDec(dRowFacture("NetHT"))
                diffNet.Tva = fact.Net.Tva - CDec(dRowFacture("NetTVA"))
                diffNet.Ttc = fact.Net.Ttc - CDec(dRowFacture("NetTTC"))

                ' Only diffTtc.Ttc is read below. The HT and Tva parts are computed but unused.
                Dim diffTtc As Montant = diffNet

                ' Je récupère le montant à payer actuel
                Dim restePayer As Decimal = CDec(dRowFacture("ResteAPayer"))

                ' Je boucle sur les paiements pour ajouter les paiements non automatique
                For Each dTmpRow As DataRow In tblPaie.Rows
                    ' Non-title payments are re-added before the title ones. The later
                    ' fact.RestePayer must already deduct them, so keep this loop first.
                    If CStr(dTmpRow("CdTypePaiement")) <> "T" Then
                        ' Je prépare un nouvel entity paiement
                        Dim paiement As Paiement = Traitement20_PreparePaiement(dTmpRow)

                        ' Je fais pareil pour le montant payé
                        paiement.MontantPaye = CDec(dTmpRow("MontantPaye"))

                        ' J'ajoute si maj
                        If paiement.MontantPaye > 0.02 Then
                            ' J'ajoute le paiement
                            fact.Paiements.Add(paiement)
                        End If
                    End If
                Next

                ' Je recalcule les totaux
                fact.RecalculTotaux()

                ' Je boucle sur les paiements titre muse
                For Each dTmpRow As DataRow In tblPaie.Rows
                    ' Title payments go second, so they absorb the change in the total. Their
                    ' stored amount serves only as the starting point.
                    If CStr(dTmpRow("CdTypePaiement")) = "T" Then
                        ' Je prépare un nouvel entity paiement
                        Dim paiement As Paiement = Traitement20_PreparePaiement(dTmpRow)

                        ' Je calcule le montant à payer par le titre
                        If restePayer = 0 Then
                            ' The invoice was fully settled before, so the title takes whatever is
                            ' still due. The non-title payments were already added and totalled
                            ' above, so the invoice ends at zero left to pay.
                            paiement.MontantPaye = fact.RestePayer
                        Else
                            ' The invoice still owed something before, so the title payment is
                            ' moved by the net TTC difference. For example, 80.00 + 20.00 gives
                            ' 100.00. A result of 0.02 or less, including a negative one, is not
                            ' added.
                            paiement.MontantPaye = CDec(dTmpRow("MontantPaye")) + diffTtc.Ttc
                        End If

                        ' J'ajoute si maj
                        If paiement.MontantPaye > 0.02 Then
                            ' J'ajoute le paiement
                            fact.Paiements.Add(paiement)
                        End If
                    End If
                Next

                ' Je recalcule les totaux
                fact.RecalculTotaux()

                ' Je sauvegarde
                If fact.SaveToDatabase() = False Then
                    ' Erreur : j'annule la transaction
                    db.RollbackTransaction(tranId)
                    Return
                End If

                ' Je resynchronise
                Dim titre As TitreMuse = fact.TitreMuse
                ' The title is saved twice. The first save stores the reset sync state, and the
                ' second stores it after reloading from Muse.
                If titre Is Nothing = False Then
                    ' Je resynchronise
                    titre.ReinitSynchroMuse()

                    ' Je sauvegarde
                    If titre.SaveToDatabase() = False Then
                        ' Erreur : j'annule la transaction
                        db.RollbackTransaction(tranId)
                        Return
                    End If

                    ' Je reprends la maj par Muse
                    titre.LoadFromMuse()

                    ' Je sauvegarde à nouveau
                    If titre.SaveToDatabase() = False Then
                        ' Erreur : j'annule la transaction
                        db.RollbackTransaction(tranId)
                        Return
                    End If
                End If
            Catch ex As Exception
                ' Any exception from the steps above ends here. The user sees the message and the
                ' invoice's transaction is rolled back.
                UserMessage.MessageException(ex)
                db.RollbackTransaction(tranId)
                Return
            End Try

            ' Je valide la transaction
            db.CommitTransaction(tranId)
        End Sub

        ''' <summary>
        ''' Returns False only when a DELETE reports failure. An invoice that is not listed returns
        ''' True with nothing changed.
        ''' </summary>
        Private Shared Function Traitement20_CasParticulers(ByVal factId As Integer, ByVal db As InterServicesDataWorker) As Boolean
            ' Selon la facture
            Select Case factId
                ' Each case deletes every FAC_DIMINUTION row of that invoice, whatever its
                ' species.
                Case 189099
                    ' Supprimer Diminution CVO Bovine CA72
                    If db.ExecuteNonQuery(CommandType.Text, "DELETE FROM dbo.FAC_DIMINUTION WHERE CdFacture=189099;").Success = False Then
                        Return False
                    End If
                Case 189135
                    ' Supprimer Diminution CVO Bovine CA56
                    If db.ExecuteNonQuery(CommandType.Text, "DELETE FROM dbo.FAC_DIMINUTION WHERE CdFacture=189135;").Success = False Then
                        Return False
                    End If
                Case 189796
                    ' Supprimer Diminution CVO Bovine CA56
                    If db.ExecuteNonQuery(CommandType.Text, "DELETE FROM dbo.FAC_DIMINUTION WHERE CdFacture=189796;").Success = False Then
                        Return False
                    End If
                Case 189910
                    ' Supprimer Diminution CVO Bovine CA74
                    If db.ExecuteNonQuery(CommandType.Text, "DELETE FROM dbo.FAC_DIMINUTION WHERE CdFacture=189910;").Success = False Then
                        Return False
                    End If
                Case 190030
                    ' Supprimer Diminution CVO Bovine CA78
                    If db.ExecuteNonQuery(CommandType.Text, "DELETE FROM dbo.FAC_DIMINUTION WHERE CdFacture=190030;").Success = False Then
                        Return False
                    End If
            End Select

            Return True
        End Function

        ''' <summary>
        ''' Only the columns listed below are copied, and a null column leaves the Paiement default
        ''' in place. MontantPaye is not copied, and each caller sets it.
        ''' </summary>
        Private Shared Function Traitement20_PreparePaiement(ByVal dRow As DataRow) As Paiement
            ' Je prépare le paiement
            Dim paie As New Paiement

            ' Je crée le type de paiement
            If dRow.IsNull("CdTypePaiement") = False Then
                paie.CodeTypePaiement = CStr(dRow("CdTypePaiement"))
            End If

            ' Je crée le code facture
            If dRow.IsNull("CdFacture") = False Then
                paie.CodeFacture = CInt(dRow("CdFacture"))
            End If

            ' Je crée la date de paiement
            If dRow.IsNull("DtPaiement") = False Then
                paie.DatePaiement = CDate(dRow("DtPaiement"))
            End If

            ' Je crée le code validation
            If dRow.IsNull("CdTypeValidation") = False Then
                paie.CodeTypeValidation = CStr(dRow("CdTypeValidation"))
            End If

            ' Je crée la date de validation
            If dRow.IsNull("DtValidation") = False Then
                paie.DateValidation = CDate(dRow("DtValidation"))
            End If

            ' Je crée le code bordereau
            If dRow.IsNull("CdBordereau") = False Then
                paie.CodeBordereau = CInt(dRow("CdBordereau"))
            End If

            ' Je crée le détail
            If dRow.IsNull("Detail") = False Then
                paie.Detail = CStr(dRow("Detail"))
            End If

            ' Je crée l'automatique
            If dRow.IsNull("EstAutomatique") = False Then
                paie.EstAutomatique = CBool(dRow("EstAutomatique"))
            End If

            ' Je crée l'OrigineDb
            If dRow.IsNull("Origine") = False Then
                paie.Origine = CStr(dRow("Origine"))
            End If

            ' Je crée la date de constat d'incident
            If dRow.IsNull("DtConstatIncidentPaiement") = False Then
                paie.DateConstatIncidentPaiement = CDate(dRow("DtConstatIncidentPaiement"))
            End If

            Return paie
        End Function

#End Region

#Region "Traitement21"

        ''' <summary>
        ''' Phase 2/5. No transaction is opened here; the statements run on the worker passed in, in
        ''' the order written.
        ''' </summary>
        Private Sub Traitement20_CorrectionSixCotisation2021(ByVal db As InterServicesDataWorker)
            ' Je charge les cotisations à rattraper
            Dim cptIds As Integer() = {114953, 115377, 115739, 115869, 117023, 117294}

            ' Je charge les factures à rattraper
            Dim factIds As Integer() = {181013, 179458, 178672, 179588, 179096, 180742}

            ' Je maj sur interface
            StatusSetInfo(FormIcons.Processing, "Phase 2/5 - Traitement des 6 rattrappage de cotisation CVO de 2021 en cours ...")

            ' Je vide les liaisons et supprime les données créées de manière erronée
            db.ExecuteNonQuery(CommandType.Text, "UPDATE dbo.FAC_COMPL_COTISATION SET CdComplCotisTrfAtm=NULL WHERE (IdComplCotisation IN (114953, 115377, 115739, 115869, 117023, 117294));")
            ' The deductions of the six invoices are deleted here. Their totals are rebuilt by the
            ' recalculation loop further down.
            db.ExecuteNonQuery(CommandType.Text, "DELETE FROM dbo.FAC_DIMINUTION WHERE (CdFacture IN (181013, 179458, 178672, 179588, 179096, 180742));")
            ' Payments, articles and CVO summaries of these invoices are deleted before the
            ' invoices themselves.
            db.ExecuteNonQuery(CommandType.Text, "DELETE FROM dbo.FAC_PAIEMENT WHERE (CdFacture IN (184464, 184465, 184466, 184467, 184469, 184470));")
            db.ExecuteNonQuery(CommandType.Text, "DELETE FROM dbo.FAC_ARTICLE WHERE (CdFacture IN (184464, 184465, 184466, 184467, 184469, 184470));")
            db.ExecuteNonQuery(CommandType.Text, "DELETE FROM dbo.FAC_BILAN_CVO WHERE (CdFacture IN (184464, 184465, 184466, 184467, 184469, 184470));")
            db.ExecuteNonQuery(CommandType.Text, "DELETE FROM dbo.FAC_FACTURE WHERE (IdFacture IN (184464, 184465, 184466, 184467, 184469, 184470));")
            ' CVO summaries referencing these contribution rows go before the rows themselves.
            db.ExecuteNonQuery(CommandType.Text, "DELETE FROM dbo.FAC_BILAN_CVO WHERE (CdComplCotisation IN (120296, 120297, 120298, 120299, 120301, 120302));")
            db.ExecuteNonQuery(CommandType.Text, "DELETE FROM dbo.FAC_COMPL_COTISATION WHERE (IdComplCotisation IN (120296, 120297, 120298, 120299, 120301, 120302));")

            ' Je supprime les paiements en trop
            db.ExecuteNonQuery(CommandType.Text, "DELETE FROM dbo.FAC_PAIEMENT WHERE (CdFacture IN (181013, 179458, 178672, 179588, 179096, 180742));")

            ' Je maj les cotisations
            For Each id As Integer In cptIds
                ' Je charge la cotisation
                Dim cpp2021 As Cotisation = Cotisation.Load(id)

                ' Je recalcule les totaux
                cpp2021.RecalculTotaux()

                ' Je sauvegarde
                cpp2021.SaveToDatabase()
            Next

            ' Je maj les factures
            For Each id As Integer In factIds
                ' Je charge la facture
                Dim fact As Facture = Facture.Load(id)

                ' Je recalcule les totaux
                fact.RecalculTotaux()

                ' Je sauvegarde
                fact.SaveToDatabase()
            Next

            ' Je dis que le 17 déc est payé
            Dim sDate2112 As String = db.FormatSqlDate(2021, 12, 17)

            ' Je créer les paiements correctifs
            db.ExecuteNonQuery(CommandType.Text, "INSERT INTO dbo.FAC_PAIEMENT (CdFacture, DtPaiement, MontantPaye, CdTypePaiement, EstAutomatique, Origine) VALUES (178672, '{0}', 82.98, 'T', -1, 'MUSE');".ToFormatInvariant(sDate2112))
            ' As in the other inserts, -1 is the true value written to EstAutomatique. Each
            ' corrective payment is recorded as an automatic title ('T') payment from MUSE.
            db.ExecuteNonQuery(CommandType.Text, "INSERT INTO dbo.FAC_PAIEMENT (CdFacture, DtPaiement, MontantPaye, CdTypePaiement, EstAutomatique, Origine) VALUES (179096, '{0}', 1165.80, 'T', -1, 'MUSE');".ToFormatInvariant(sDate2112))
            db.ExecuteNonQuery(CommandType.Text, "INSERT INTO dbo.FAC_PAIEMENT (CdFacture, DtPaiement, MontantPaye, CdTypePaiement, EstAutomatique, Origine) VALUES (179458, '{0}', 912.31, 'T', -1, 'MUSE');".ToFormatInvariant(sDate2112))
            db.ExecuteNonQuery(CommandType.Text, "INSERT INTO dbo.FAC_PAIEMENT (CdFacture, DtPaiement, MontantPaye, CdTypePaiement, EstAutomatique, Origine) VALUES (179588, '{0}', 33.97, 'T', -1, 'MUSE');".ToFormatInvariant(sDate2112))
            db.ExecuteNonQuery(CommandType.Text, "INSERT INTO dbo.FAC_PAIEMENT (CdFacture, DtPaiement, MontantPaye, CdTypePaiement, EstAutomatique, Origine) VALUES (180742, '{0}', 25.04, 'T', -1, 'MUSE');".ToFormatInvariant(sDate2112))
            db.ExecuteNonQuery(CommandType.Text, "INSERT INTO dbo.FAC_PAIEMENT (CdFacture, DtPaiement, MontantPaye, CdTypePaiement, EstAutomatique, Origine) VALUES (181013, '{0}', 26.32, 'T', -1, 'MUSE');".ToFormatInvariant(sDate2112))

            ' Je replace le bonne parmetrage d'avec CVO Bovin
            db.ExecuteNonQuery(CommandType.Text, "UPDATE dbo.FAC_COMPL_COTISATION SET AvecCvoBovins=-1 WHERE (IdComplCotisation IN (114953, 115377, 115739));")
            db.ExecuteNonQuery(CommandType.Text, "UPDATE dbo.FAC_COMPL_COTISATION SET AvecCvoBovins=-1, AvecForfaitCvoBovins=-1 WHERE IdComplCotisation=115869;")
            db.ExecuteNonQuery(CommandType.Text, "UPDATE dbo.FAC_COMPL_COTISATION SET AvecCvoOvinsCaprins=-1, AvecCvoOvins=-1 WHERE IdComplCotisation=117023;")
            db.ExecuteNonQuery(CommandType.Text, "UPDATE dbo.FAC_COMPL_COTISATION SET AvecCvoOvinsCaprins=-1, AvecCvoOvins=-1, AvecCvoCaprins=-1 WHERE IdComplCotisation=117294;")

            ' Je reprends la maj des factures : vite fait bien fait
            db.ExecuteNonQuery(CommandType.Text, "UPDATE dbo.FAC_FACTURE SET Statut='PA', TotalPaye=NetTTC, ResteAPayer=0, NbPaiements=1, AjustementSuiteTitre=NULL WHERE (IdFacture IN (181013, 179458, 178672, 179588, 179096, 180742));")
            ' These invoices are marked paid directly in SQL. The loop below then reloads and
            ' recalculates them, so the saved totals agree with the inserted payments.
            db.ExecuteNonQuery(CommandType.Text, "UPDATE dbo.FAC_FACTURE SET CdBordereauATM=69 WHERE (IdFacture IN (181013, 179458, 178672, 179588, 179096, 180742));")

            ' Je supprime les BilanCvo et bordereaux existants
            db.ExecuteNonQuery(CommandType.Text, "DELETE FROM dbo.FAC_BILAN_CVO WHERE CdBordereau IN (4370, 4372);")
            ' CVO summaries of these bordereaux are removed before the bordereaux themselves. They
            ' are rebuilt per contribution at the end.
            db.ExecuteNonQuery(CommandType.Text, "DELETE FROM dbo.FAC_BORDEREAU WHERE IdBordereau IN (4370, 4372);")

            ' Je maj les factures
            For Each id As Integer In factIds
                ' Je charge la facture
                Dim fact As Facture = Facture.Load(id)

                ' Je recalcule les totaux
                fact.RecalculTotaux()

                ' Je sauvegarde
                fact.SaveToDatabase()
            Next

            ' Je réinsère les BilanCvoCotisation
            For Each id As Integer In cptIds
                ' Je charge la cotisation
                Dim cotis As Cotisation = Cotisation.Load(id)

                ' Je créé un bilanCVO
                Dim bilan As New BilanCvoCotisation(cotis)

                ' Je sauvegarde
                bilan.SaveToDatabase()
            Next
        End Sub

        ''' <summary>
        ''' Phase 1/5. The invoice's link to the title and its Bellemex keys are cleared first, so
        ''' the title row can then be deleted without the invoice pointing at it.
        ''' </summary>
        Private Sub Traitement20_Facture_188282(ByVal db As InterServicesDataWorker)
            ' Je maj sur interface
            StatusSetInfo(FormIcons.Processing, "Phase 1/5 - Traitement de la facture n°{0} en cours ...", 188282)

            ' Je supprime le titre MUSE (de manière NON TRACABLE car l'outil n'est pas spécifiquement développé *pour ça* et hop ;)
            db.ExecuteNonQuery(CommandType.Text, "UPDATE dbo.FAC_FACTURE SET CdMuseTitre=NULL WHERE IdFacture=188282;")
            db.ExecuteNonQuery(CommandType.Text, "UPDATE dbo.FAC_FACTURE SET BellemexCleRdo=NULL, BellemexUserCreation=NULL WHERE IdFacture=188282;")
            ' Runs after the CdMuseTitre update above, once invoice 188282 no longer refers to
            ' this title.
            db.ExecuteNonQuery(CommandType.Text, "DELETE FROM dbo.FAC_MUSE_TITRE WHERE IdMuseTitre=97709;")

            ' Je charge la facture
            Dim fact As Facture = Facture.Load(188282)

            ' J'ôte la demande de facturation CA67
            fact.OterDemandeFacturationCA67()

            ' Je sauvegarde
            fact.SaveToDatabase()
        End Sub

        ''' <summary>
        ''' Phase 4/5. Only 'P' payments are kept, the invoice is reset to status 'AT', and it is
        ''' then recalculated. Last, the sync flag of its title is cleared.
        ''' </summary>
        Private Sub Traitement20_FacturesPaiementZ(ByVal db As InterServicesDataWorker, ByVal idFact As Integer)
            ' Je maj sur interface
            StatusSetInfo(FormIcons.Processing, "Phase 4/5 - Traitement de la facture n°{0} en cours ...", idFact)

            ' Je supprime les paiements hors type 'P' et je réinitialise la facture (de manière NON TRACABLE car l'outil n'est pas spécifiquement développé *pour ça* et hop ;)
            db.ExecuteNonQuery(CommandType.Text, "DELETE dbo.FAC_PAIEMENT WHERE (CdFacture={0} AND CdTypePaiement<>'P');".ToFormatInvariant(idFact))
            ' ResteAPayer starts from the net minus the deductions. For example, NetTTC 500.00
            ' with DiminutionTTC 50.00 gives 450.00, before RecalculTotaux takes the remaining 'P'
            ' payments into account.
            db.ExecuteNonQuery(CommandType.Text, "UPDATE dbo.FAC_FACTURE SET Statut='AT', TotalPaye=0, ResteAPayer=(NetTTC-DiminutionTTC), NbPaiements=0, AjustementSuiteTitre=NULL WHERE IdFacture={0};".ToFormatInvariant(idFact))

            ' Je charge la facture
            Dim fact As Facture = Facture.Load(idFact)

            ' Je recalcul pour mise à jour
            fact.RecalculTotaux()

            ' Je sauve
            fact.SaveToDatabase()

            ' Je réinitialise (de manière NON TRACABLE car l'outil n'est pas spécifiquement développé *pour ça* et hop ;)
            db.ExecuteNonQuery(CommandType.Text, "UPDATE dbo.FAC_MUSE_TITRE SET IndicateurSynchroMuse=0 WHERE IdMuseTitre={0};".ToFormatInvariant(fact.CodeTitreMuse))
        End Sub

#End Region

    End Class

End Namespace
