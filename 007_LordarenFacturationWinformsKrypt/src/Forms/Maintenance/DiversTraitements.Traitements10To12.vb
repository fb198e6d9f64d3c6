#Region " Imports "

Imports System.Data.SqlClient
Imports System.Text

Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Editions
Imports Lordaren.InterServices.Data
Imports Lordaren.InterServices.Objets

Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Extensions
Imports GallaTor.UI.Core
Imports GallaTor.Winforms
Imports System.Linq

#End Region

Namespace Forms.Maintenance


    Partial Public NotInheritable Class DiversTraitements
        Inherits GallaTor.Winforms.Krypton.Forms.BaseForm


#Region " Constantes "

#End Region

#Region " Traitements spécifiques "

        ''' <summary>
        ''' Marks accounting slips as cashed. A slip qualifies only if it has been sent to
        ''' accounting, is not of type "V", and its organisme options at the emission date use Muse
        ''' accounting. The same rules are checked again in SaveToDatabase.
        ''' </summary>
        Private Sub Traitement10()

            Dim inCount As Integer
            Dim inIndex As Integer = 0
            Dim blnOK As Boolean

            ' Initialisations
            Dim bordereaux As BordereauCollection = BordereauCollection.Load(False, AddressOf MyBase.HandleBaseFormEvents)
            With bordereaux

                ' Contrôles de cohérence
                Select Case True

                    'Cas 1 : On n'a trouvé aucun bordereau
                    Case (bordereaux Is Nothing), (.Count = 0)

                        UserMessage.MessageCritical("Fin de traitement", "Aucun bordereau n'a été trouvé.")
                        Exit Sub

                End Select

                ' Traitement
                CursorSetHourglass()
                ProgressBarInitialize(.Count)
                inCount = 0
                For Each objBordereau As Bordereau In bordereaux

                    inCount += 1
                    ProgressBarSetValue(inCount)
                    StatusSetInfo(FormIcons.Processing, "Traitement du bordereau n°{0} en cours ....", objBordereau.IdBordereau)

                    ' Controles Métier : et dans le SaveToDatabase() aussi !
                    If (objBordereau.DateEnvoiFichierCompta <> Nothing) Then
                        If (objBordereau.TypeBordereau <> "V") Then
                            If (objBordereau.Organisme.GetOptions(objBordereau.DateEmission).EstComptabiliteMuse) Then

                                objBordereau.DateEncaissementCompta = Date.Now
                                objBordereau.UserEncaissementCompta = "[Initialisation]"

                                ' A slip that fails Validate is left unchanged and is not counted
                                ' among the updated ones.
                                If (objBordereau.Validate()) Then

                                    ' Each slip is saved on its own: a failure stops the loop, and
                                    ' the slips saved before it stay updated.
                                    If (Not objBordereau.SaveToDatabase()) Then GoTo ErreurMaj

                                    inIndex += 1

                                End If

                            End If
                        End If
                    End If

                Next
                StatusClearInfo()
                ProgressBarReset()

                blnOK = True

            End With

            If (blnOK) Then

                ' For example, 12 updated slips out of 40 read gives "12 bordereaux sur 40".
                UserMessage.MessageInformation("Fin de traitement", "Le traitement s'est terminée avec succès.{0}L'opération a mis à jour {1} bordereaux sur {2}.", Environment.NewLine, inIndex, inCount)

            End If
            Return

ErreurMaj:

            StatusClearInfo()
            ProgressBarReset()
            UserMessage.MessageCritical("Fin de traitement", "Une erreur s'est produite dans le traitement.")

        End Sub

        ''' <summary>
        ''' Suite à la disparition du code PRELEVMT AUTO dans les commandes de la CRA, les adhésions actives de la CRA sont clotûrées au 30/06/2013.
        ''' Des adhésions actives sont créées sur la CARA.
        ''' </summary>
        Private Sub Traitement11()

            ' On se contente d'afficher un panneau d'information avant de lancer les opérations.
            Select Case UserMessage.MessageQuestion(
                MessageQuestionType.YesNo,
                "Mise à jour des référentiel d'édition",
                "Avez-vous mis à jour les référentiels d'édition avant de poursuivre ?")

                ' Only an explicit No cancels; any other answer goes on with the maintenance.
                Case UserMessageResponse.No
                    Return

                Case Else

                    ' Effectue les traitements
                    If (Traitement11_RecalculIbanManquants() AndAlso _
                    Traitement11_VerfificationAdhPrelActives() AndAlso _
                    Traitement11_BasculementAdhPrelActives() AndAlso _
                    Traitement11_EnleveBicTemporaire() AndAlso _
                    Traitement11_BasculementCommandesActives(Nothing)) Then

                        UserMessage.MessageInformation("Fin de maintenance", "L'opération de maintenance est terminée")

                    End If

                    Return

            End Select

        End Sub

        ''' <summary>
        ''' Vérifie les autorisations de prélèvement automatique actives, sont correctement gérées suite au passage
        ''' à la nouvelle règle métier associée à la disparition des blocs de prélèvement dans les commandes d'adhésions.
        ''' Si des incohérences sont identifiées, elles doivent être rectifées manuellement et la maintenance doit alors être relançée.
        ''' </summary>
        Private Function Traitement11_VerfificationAdhPrelActives() As Boolean

            Dim blnOK As Boolean = False
            Dim dw As InterServicesDataWorker = Nothing
            Dim dt As DataTable = Nothing
            Dim adhPrels As AdhesionPrelAutoCollection = Nothing
            Dim cpt As Integer

            'Recherche des adhésions actives
            dw = InterServicesDataWorker.NewInstance()
            CursorSetHourglass()
            StatusSetInfo(FormIcons.Processing, "Recherche des autorisations de prélèvement actives")
            ' All active authorisations are checked, whatever their organisme, before anything is
            ' moved.
            dt = dw.GetDataTable(AddressOf HandleBaseFormEvents, CommandType.Text, "SELECT * FROM dbo.FAC_ADH_PREL_AUTO WHERE (DtFinAutorisation IS NULL)")
            adhPrels = AdhesionPrelAutoCollection.NewInstance()
            adhPrels.Fill(True, dt)

            ' Recherche des incohérences
            StatusSetInfo(FormIcons.Processing, "Vérification des autorisations de prélèvement actives")
            ProgressBarInitialize(adhPrels.Count)
            cpt = 1
            For Each adhPrel As AdhesionPrelAuto In adhPrels

                Dim tiersAdh As Tiers = adhPrel.Tiers

                ' A date compared with Nothing is compared with Date.MinValue, so this means the
                ' tiers has an end of activity.
                If (tiersAdh.DateFinActivite <> Nothing) Then

                    If (adhPrel.DateDebutAutorisation < tiersAdh.DateFinActivite) Then

                        ' Un cheptel non intégré avec DtFinActivite
                        adhPrel.DateFinAutorisation = tiersAdh.DateFinActivite

                    Else

                        ' Un CRA ou une entreprise intégrée, il faut vérifier et corriger manuellement
                        UserMessage.MessageCritical("Autorisation de prélèvement à rectifier manuellement", "Le cheptel {0} " & _
                        "comporte des autorisations de prélèvement incohérentes qu'il faut corriger " & _
                        "manuellement avant de poursuivre.", adhPrel.FormattedNumeroTiers)
                        ' Leaving here skips the save, so end dates already set on earlier rows in
                        ' this loop are not stored. The whole check must be run again after the
                        ' manual correction.
                        GoTo ErreurMaj

                    End If

                End If

                ' Incrémente la progress bar
                ProgressBarSetValue(cpt)
                cpt += 1

            Next
            ProgressBarReset()

            StatusSetInfo(FormIcons.Disquette, "Validation des mises à jour détectées")
            If (Not adhPrels.SaveToDatabase()) Then

                UserMessage.MessageCritical("Erreur de sauvegarde", "Une erreur s'est produite lors de la sauvegarde. Le processus de maintenance va s'arrêter.")
                GoTo ErreurMaj

            End If
            blnOK = True

ErreurMaj:

            ' Restaure l'interface
            MyBase.ResetAllStatusInfo()
            MyBase.CursorSetDefaut()

            Return blnOK

        End Function

        ''' <summary>
        ''' Suite à la disparition du code PRELEVMT AUTO dans les commandes de la CRA, les adhésions actives de la CRA sont clotûrées au 30/06/2013.
        ''' Des adhésions actives sont créées sur la CARA.
        ''' </summary>
        Private Function Traitement11_BasculementAdhPrelActives() As Boolean

            Dim blnOK As Boolean = False
            Dim dw As InterServicesDataWorker = Nothing
            Dim dt As DataTable = Nothing
            Dim adhPrels As AdhesionPrelAutoCollection = Nothing
            Dim cpt As Integer

            'Recherche des adhésions actives
            dw = InterServicesDataWorker.NewInstance()
            CursorSetHourglass()
            StatusSetInfo(FormIcons.Processing, "Recherche des autorisations de prélèvement actives")
            ' Only active CRAEL authorisations are closed and copied to CARAE.
            dt = dw.GetDataTable(AddressOf HandleBaseFormEvents, CommandType.Text, "SELECT * FROM dbo.FAC_ADH_PREL_AUTO WHERE (DtFinAutorisation IS NULL) AND (CdOrganisme='CRAEL')")
            adhPrels = AdhesionPrelAutoCollection.NewInstance()
            adhPrels.Fill(True, dt)

            ' Basculement des adhésions vers la CARAE
            StatusSetInfo(FormIcons.Processing, "Basculement des autorisations de prélèvement actives")
            ProgressBarInitialize(adhPrels.Count)
            cpt = 1
            Dim adhPrelsCARA As AdhesionPrelAutoCollection = AdhesionPrelAutoCollection.NewInstance()
            For Each adhPrel As AdhesionPrelAuto In adhPrels

                Dim bolDateValid As Boolean = True
                Dim tiersAdh As Tiers = adhPrel.Tiers

                ' Si le tiers n'a pas de fin d'activité, on la fixe au 30/06/2013. La date de fin d'autorisation rétrocède sur le tiers
                If (tiersAdh.DateFinActivite = Nothing) Then

                    adhPrel.DateFinAutorisation = New Date(2013, 6, 30)

                Else

                    ' Si la date de fin d'activité du tiers est inférieure à la date de fin d'autorisation, date de fin d'autorisation prend la date de fin d'activité du tiers.
                    ' Le tiers est sorti de son activité et n'est donc pas intégré dans l'adhésion en cours sur la CARA.
                    If (tiersAdh.DateFinActivite < New Date(2013, 6, 30)) Then

                        adhPrel.DateFinAutorisation = tiersAdh.DateFinActivite
                        bolDateValid = False

                    Else

                        ' Sinon, date de fin d'autorisation prend la date du 30/06/2013. Le tiers est intégré dans l'adhésion en cours sur la CARA.
                        adhPrel.DateFinAutorisation = New Date(2013, 6, 30)

                    End If

                End If

                ' Create Adhésion Prélèvement Auto CARA
                If (bolDateValid) Then

                    Dim categorieCARA As CategoriePrestation = CategoriePrestation.GetCategoriePrestation(Organisme.GetOrganisme("CARAE"), adhPrel.CodeCategoriePrestation)
                    ' With no matching category on CARAE, no copy is made for this authorisation
                    ' and nothing is reported.
                    If (categorieCARA IsNot Nothing) Then

                        Dim adhPrelCARA As Objets.AdhesionPrelAuto = New Objets.AdhesionPrelAuto(Organisme.GetOrganisme("CARAE"), _
                        categorieCARA, _
                        adhPrel.NumeroTiers) With {
                        .CodeBanque = adhPrel.CodeBanque,
                        .CodeGuichet = adhPrel.CodeGuichet,
                        .NumCompte = adhPrel.NumCompte,
                        .CleRib = adhPrel.CleRib,
                        .NomBanque = adhPrel.NomBanque,
                        .Bic = adhPrel.Bic,
                        .Observations = "Créé automatique par transfert de la CRA vers la CARA."}

                        ' Calcule l'IBAN et le Bic
                        adhPrelCARA.CalculeIban()
                        If (String.IsNullOrEmpty(adhPrelCARA.Bic)) Then adhPrelCARA.Bic = _TXT_FICTIF

                        ' Calcule les dates de début et de fin d'autorisation
                        Dim debDate As Date = If(tiersAdh.DateDebutActivite < adhPrel.DateDebutAutorisation, adhPrel.DateDebutAutorisation, tiersAdh.DateDebutActivite)
                        If (debDate < New Date(2012, 7, 1)) Then debDate = New Date(2012, 7, 1)
                        adhPrelCARA.DateDebutAutorisation = debDate
                        adhPrelCARA.DateFinAutorisation = tiersAdh.DateFinActivite
                        adhPrelsCARA.Add(adhPrelCARA)

                    End If

                End If

                ' Incrémente la progress bar
                ProgressBarSetValue(cpt)
                cpt += 1

            Next
            ProgressBarReset()

            StatusSetInfo(FormIcons.Disquette, "Validation des mises à jour détectées")
            ' The closed CRAEL rows are saved before the CARAE copies, so if the second save fails
            ' the closures are already stored.
            If (Not adhPrels.SaveToDatabase()) Then

                UserMessage.MessageCritical("Erreur de sauvegarde", "Une erreur s'est produite lors de la sauvegarde. Le processus de maintenance va s'arrêter.")
                GoTo ErreurMaj

            End If
            If (Not adhPrelsCARA.SaveToDatabase()) Then

                UserMessage.MessageCritical("Erreur de sauvegarde", "Une erreur s'est produite lors de la sauvegarde. Le processus de maintenance va s'arrêter.")
                GoTo ErreurMaj

            End If

            blnOK = True

ErreurMaj:

            ' Restaure l'interface
            MyBase.ResetAllStatusInfo()
            MyBase.CursorSetDefaut()

            Return blnOK

        End Function

        ''' <summary>
        ''' Fills missing IBANs and keeps authorisation dates within the activity of the tiers. If
        ''' any authorisation ends up with an end on or before its start, nothing is saved and False
        ''' stops the maintenance.
        ''' </summary>
        Private Function Traitement11_RecalculIbanManquants() As Boolean

            Dim blnOK As Boolean = False
            Dim dw As InterServicesDataWorker = Nothing
            Dim dt As DataTable = Nothing
            Dim adhPrels As AdhesionPrelAutoCollection = Nothing
            Dim objInvalidNumTiers As New Text.StringBuilder
            Dim cpt As Integer

            ' Recherche des adhésions sans IBAN
            dw = InterServicesDataWorker.NewInstance()
            CursorSetHourglass()
            StatusSetInfo(FormIcons.Processing, "Recherche des autorisations de prélèvement sans IBAN")
            dt = dw.GetDataTable(AddressOf HandleBaseFormEvents, CommandType.Text, "SELECT * FROM dbo.FAC_ADH_PREL_AUTO WHERE (Iban IS NULL)")
            adhPrels = AdhesionPrelAutoCollection.NewInstance()
            adhPrels.Fill(True, dt)

            ' Recalcul des IBAN
            StatusSetInfo(FormIcons.Processing, "Recalcul des IBAN")
            ProgressBarInitialize(adhPrels.Count)
            cpt = 1
            For Each adhPrel As AdhesionPrelAuto In adhPrels

                Dim tiersAdh As Tiers = adhPrel.Tiers

                ' Calcule l'IBAN et le Bic
                adhPrel.CalculeIban()
                If (String.IsNullOrEmpty(adhPrel.Bic)) Then adhPrel.Bic = _TXT_FICTIF

                ' On ajuste les dates d'autorisation
                If (tiersAdh.DateFinActivite <> Nothing And adhPrel.DateFinAutorisation > tiersAdh.DateFinActivite) Then
                    adhPrel.DateFinAutorisation = tiersAdh.DateFinActivite
                End If
                If (adhPrel.DateDebutAutorisation < tiersAdh.DateDebutActivite) Then
                    adhPrel.DateDebutAutorisation = tiersAdh.DateDebutActivite
                End If
                ' Inconsistent rows are reloaded so their in-memory changes are dropped, and their
                ' numbers are listed as "A, B" in the message below.
                If (adhPrel.DateFinAutorisation <= adhPrel.DateDebutAutorisation) Then
                    If (objInvalidNumTiers.Length > 0) Then
                        objInvalidNumTiers.Append(", ")
                    End If
                    objInvalidNumTiers.Append(adhPrel.FormattedNumeroTiers)
                    adhPrel.Reload()
                End If

                ' Met à jour la progressbar
                ProgressBarSetValue(cpt)
                cpt += 1

            Next
            ProgressBarReset()

            ' One inconsistent row is enough to skip the save for the whole collection.
            If (objInvalidNumTiers.Length > 0) Then

                UserMessage.MessageCritical("Autorisation de prélèvement à rectifier manuellement",
                                            "Les cheptels {0} comportent des autorisations de prélèvement incohérentes qu'il faut corriger manuellement avant de poursuivre.",
                                            objInvalidNumTiers.ToString())

            Else

                ' Sauvegarde les données
                StatusSetInfo(FormIcons.Disquette, "Validation des mises à jour détectées")
                If (Not adhPrels.SaveToDatabase()) Then

                    UserMessage.MessageCritical("Erreur de sauvegarde", "Une erreur s'est produite lors de la sauvegarde. Le processus de maintenance va s'arrêter.")
                    GoTo ErreurMaj

                End If

                blnOK = True

            End If

ErreurMaj:

            ' Restaure l'interface
            MyBase.ResetAllStatusInfo()
            MyBase.CursorSetDefaut()

            Return blnOK

        End Function

        ''' <summary>
        ''' Always returns True, so the chain goes on to the order switch whatever the update
        ''' affected.
        ''' </summary>
        Private Function Traitement11_EnleveBicTemporaire() As Boolean

            Dim dw As InterServicesDataWorker = Nothing

            CursorSetHourglass()

            ' SUpprime les BIC fictifs : ils seront complétés ultérieurement
            dw = InterServicesDataWorker.NewInstance()
            StatusSetInfo(FormIcons.Processing, "Suppression des BIC temporaires")
            dw.ExecuteNonQuery(AddressOf HandleBaseFormEvents, CommandType.Text, _
            "UPDATE FAC_ADH_PREL_AUTO SET Bic=NULL WHERE Bic='{0}';".ToFormatInvariant(_TXT_FICTIF))

            StatusClearInfo()
            CursorSetDefaut()

            Return True

        End Function

        ''' <summary>
        ''' Supprime DtFinAutorisation sur les commandes actives, les factures pour faire disparaitre PRELEVMT AUTO.
        ''' Les autorisations de prélèvements arrivant en fin d'activité sont bien gérées.
        ''' </summary>
        Private Function Traitement11_BasculementCommandesActives(ByVal preSql As IList(Of String)) As Boolean

            ' Table de réconciliation
            Dim blnOK As Boolean = False
            Dim dw As InterServicesDataWorker = Nothing
            Dim trxId As Guid = Nothing
            CursorSetHourglass()

            ' Supprime les modalités de prélèvement automatique surnuméraires lié aux adhésions
            dw = InterServicesDataWorker.NewInstance()
            ' Everything from here to the commit or rollback goes through this worker and this
            ' transaction id.
            trxId = dw.BeginTransaction()

            ' Recherche les commandes actives
            StatusSetInfo(FormIcons.Processing, "Recherche des commandes actives")

            ' Script habituel
            If (preSql IsNot Nothing AndAlso preSql.Count <> 0) Then

                For Each strSql As String In preSql

                    dw.ExecuteNonQuery(CommandType.Text, strSql)

                Next

            End If

            ' Puis lancement du script standard
            Dim fact As New StringBuilder()

            fact.Append("SELECT cde.* ")
            fact.Append("FROM (dbo.V_FAC_A_FACTURER fx INNER JOIN dbo.FAC_FACTURE fa ")
            fact.Append("ON fx.IDFacture = fa.IdFacture) ")
            fact.Append("INNER JOIN dbo.FAC_CDE_COMMANDE cde ON fa.CdCommande = cde.IdCommande ")
            fact.Append("WHERE fx.CdOrganisme='CRAEL';")

            Dim dt = dw.GetDataTable(AddressOf HandleBaseFormEvents,
                                              CommandType.Text,
                                              fact.ToString())

            ' Crée la collection de commandes
            Dim commandes As CommandeCollection = CommandeCollection.NewInstance()
            commandes.Fill(True, dt)

            ' Recherche les lien lotcde en jeu
            StatusSetInfo(FormIcons.Processing, "Recherche des liaisons")
            Dim links As New Generic.Dictionary(Of Integer, LotCde)()

            ' Each lot is kept once under its old id, even when several orders share it, and only
            ' for orders that have a lot. The check on LotCommandes further down relies on this to
            ' find every key it looks up.
            For Each com As Commande In commandes
                If Not (com.LotCommandes Is Nothing OrElse links.ContainsKey(com.CodeLotCommandes)) Then
                    links.Add(com.CodeLotCommandes, com.LotCommandes)
                End If
            Next

            ' On commence par créer les nouveaux liens
            StatusSetInfo(FormIcons.Processing, "Création des nouvelles liaisons")
            Dim linksid As List(Of Integer) = links.Keys.ToList
            ' Each old lot gets exactly one new lot on CARAE. The dictionary keeps the old id as
            ' key and now holds the saved new lot, whose IdLotCommande is given to the orders
            ' below.
            For Each linkid As Integer In linksid

                Dim oldcdelot = links(linkid)

                ' On crée ici une liaison vierge
                Dim cdelot As LotCde = New LotCde() With {
                .Annee = oldcdelot.Annee,
                .Organisme = Organisme.GetOrganisme("CARAE"),
                .CategorieLot = CategoriePrestation.GetCategoriePrestation(Organisme.GetOrganisme("CARAE"), oldcdelot.CodeCategorieLot),
                .Commentaire = oldcdelot.Commentaire,
                .DateCreation = oldcdelot.DateCreation,
                .ReferenceExterne = oldcdelot.ReferenceExterne}

                ' Sauvegarde le lien pour que le script Sql standard fonctionne correctement
                If Not cdelot.SaveToDatabase() Then GoTo ErreurMaj

                ' Et on l'ajoute dans la collection
                links(linkid) = cdelot

            Next

            ' On relance le script sql habiutel
            StatusSetInfo(FormIcons.Processing, "Basculement des commandes actives")
            ProgressBarInitialize(commandes.Count)
            Dim cpt As Integer = 1
            For Each cde As Commande In commandes

                ' Bascule sur la CARA
                cde.Organisme = Organisme.GetOrganisme("CARAE")

                ' Recharge la prestation pour la bonne catégorie (la CARA se retrouvera directement avec la bonne catégorie)
                Dim presta As Prestation = Prestation.GetPrestation(cde.Organisme, cde.Prestation.CodePrestation)
                cde.Prestation = presta

                ' Remplace l'id de la liaison
                If cde.LotCommandes IsNot Nothing Then
                    ' The key is still the old lot id here, because CodeLotCommandes is changed
                    ' only on this line.
                    cde.CodeLotCommandes = links(cde.CodeLotCommandes).IdLotCommande
                End If

                ' Met à jour les tarifs articles (à cause des catégories)
                For Each art In cde.Articles

                    ' The price is reloaded from the CARAE tariff at the order's value date,
                    ' because the category changes with the organisme.
                    Dim tarif = TarifArticle.Load(cde.DateValeur, "CARAE", art.TarifArticle.CodeCategorie, art.TarifArticle.CodeReference)
                    art.TarifArticle = tarif
                    If Not art.SaveToDatabase Then GoTo ErreurMaj

                Next

                ' Met à jour les différentes organismes en jeu, dans les editions
                If cde.Editions IsNot Nothing Then

                    For Each ed In cde.Editions

                        Dim hist = EditHistoFact.Load(ed.Id)
                        hist.CodeOrganisme = "CARAE"
                        ' The offset is added to the stored value, so a model coded 115 becomes
                        ' 20115. A second pass over the same edition adds it again.
                        hist.CodeModele = hist.CodeModele + 20000
                        If Not hist.SaveToDatabase Then GoTo ErreurMaj

                    Next

                End If

                ' Régénère la facture. On corrige alors manuellement le modèle dans le dossier client
                If Not cde.RegenererFacture Then GoTo ErreurMaj

                If Not cde.SaveToDatabase Then GoTo ErreurMaj

                ' Reharge la commande
                cde.Reload()

                ' Et détermine le mode de paiement auto
                cde.DeterminerPrelevementAuto()

                ' Et on sauvegarde
                If Not cde.SaveToDatabase Then GoTo ErreurMaj

                ' Incrémente la progress bar
                ProgressBarSetValue(cpt)
                cpt += 1

            Next
            ProgressBarReset()

            ' Ici, on supprime les éventuels cdelot qui seraient vides 
            StatusSetInfo(FormIcons.Processing, "Suppression des lots superflus")

            linksid = links.Keys.ToList
            For Each linkid As Integer In linksid

                ' Old lots are reloaded by their old id. Only lots left with no order are deleted,
                ' and the delete is then saved.
                Dim cdelot As LotCde = LotCde.Load(linkid)
                If cdelot.Commandes.Count = 0 Then
                    If Not cdelot.Delete Then GoTo ErreurMaj
                    If Not cdelot.SaveToDatabase Then GoTo ErreurMaj
                End If
            Next

            StatusSetInfo(FormIcons.Disquette, "Validation de la transaction")
            dw.CommitTransaction(trxId)
            blnOK = True

            GoTo Fin

' Any failure after the transaction opens lands here and rolls back the transaction of this
' worker. GoTo Fin above keeps a successful run from reaching this block.
ErreurMaj:

            StatusSetInfo(FormIcons.CroixRouge, "Annulation de la transaction")
            dw.RollbackTransaction(trxId)
            UserMessage.MessageCritical(
                "Erreur de sauvegarde",
                "Une erreur s'est produite lors de la sauvegarde. Le processus de maintenance va s'arrêter.")
            blnOK = False

Fin:

            ' Restaure l'interface
            MyBase.ResetAllStatusInfo()
            MyBase.CursorSetDefaut()

            Return blnOK

        End Function

        ''' <summary>
        ''' Ici, il s'agit de mettre à jour la date de fin de validité des prestations, de basculer les commandes en facturation
        ''' directe et les factures actives de la période en facturation rapprochée, ces factures devant disparaitres une fois la cotisation transmise.
        ''' Les paiments liés aux petites factures devant disparaitres sont évidemments effacés. Puis on applique les scripts habituels
        ''' </summary>
        Private Sub Traitement12()

            Dim scripts As New List(Of String)

            ' Suppression des paiements liés aux niveaux cotisations
            scripts.Add("UPDATE dbo.FAC_PRESTATIONS SET DtFinValidite='31/12/2013' WHERE CdOrganisme='CRAEL' AND DtFinValidite='30/06/2013';")
            scripts.Add("UPDATE dbo.FAC_CDE_COMMANDE SET TypeFacture='F', TypePaiement=NULL WHERE (CdAnnee='13' AND TypeFacture='R' AND CdOrganisme='CRAEL');")
            ' This DELETE must stay before the FAC_FACTURE update below: it selects payments
            ' through invoices still typed 'R', and that update turns them into 'F', so running it
            ' first would leave the payments in place.
            scripts.Add("DELETE FROM dbo.FAC_PAIEMENT FROM dbo.FAC_PAIEMENT p INNER JOIN dbo.FAC_FACTURE f ON (p.CdFacture=f.IdFacture) WHERE (f.Annee='13' AND f.TypeFacture='R' AND f.CdOrganisme='CRAEL' AND f.CdCommande IS NOT NULL);")
            ' The reset matches the payments deleted just above: nothing paid, no payments,
            ' remaining amount equal to NetTTC. For example, an invoice with NetTTC 120 and
            ' TotalPaye 120 ends with ResteAPayer 120 and TotalPaye 0.
            scripts.Add("UPDATE dbo.FAC_FACTURE SET TypeFacture='F', Statut='AT', DtMiseEnFact=NULL, ResteAPayer=NetTTC, TotalPaye=0, NbPaiements=0, DerniereDatePaiement=NULL WHERE (Annee='13' AND TypeFacture='R' AND CdOrganisme='CRAEL' AND CdCommande IS NOT NULL);")

            ' Puis applique les scripts de cotisation
            If (Traitement11_BasculementCommandesActives(scripts) AndAlso
            Traitement12_BasculementCotisationsActives(Nothing)) Then

                UserMessage.MessageInformation("Fin de maintenance", "L'opération de maintenance est terminée")

            End If

        End Sub


#End Region


    End Class


End Namespace
