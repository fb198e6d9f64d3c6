' Splits an existing livestock contribution type into its base type and a separate CIE
' contribution type. The split function clones the type, keeping only its CVO-mode articles. For
' each contribution of the type, it creates a CIE twin, clears the livestock counts on the base,
' regenerates both invoices and links the pair under a shared group number. It also carries over
' billing, billing request, Bellemex key and cancellation state. Deletions of the moved articles
' are queued and run only at the end, after each affected billing request is recalculated, and
' FAC_MAINTENANCE markers then stop a rerun on either type. Traitement26 wraps the 2026 split in
' one transaction opened on the data worker, committing on success and rolling back on failure.
Imports Microsoft.Data.SqlClient
Imports GallaTor
Imports GallaTor.Data.SqlServer
Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports GallaTor.UI.Core
Imports GallaTor.Winforms.Krypton.Forms
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Winforms.Krypton.Extensions
Imports Lordaren.InterServices.Data
Imports Lordaren.InterServices.Objets

Namespace Forms.Maintenance
Partial Public NotInheritable Class DiversTraitements
    Inherits BaseForm

#Region "Traitement 25 : Split cotisation 2025 pour création de la cotisation CIE 2025"

    'Le systeme distingue 2 cotisations pour la CIE 
    Private Function Traitement25_SplitCotisation(db As InterServicesDataWorker, org As Organisme, typeCot As TypeCotisation) As Boolean
        'Verification du status 
        If org Is Nothing Then Return False
        ' Both arguments are required; a missing one is reported as failure without showing any
        ' message.
        If typeCot Is Nothing Then Return False

        'Vérification s'il a déjà été traité
        If db.GetDataTable(CommandType.Text, "SELECT DtTermine FROM dbo.FAC_MAINTENANCE WHERE ((TypeOperation='SPLIT_CIE') AND (IdEntite={0}))".ToFormatInvariant(typeCot.IdTypeCotisation)).Rows.Count > 0 Then
            ' A SPLIT_CIE row in FAC_MAINTENANCE for this type id means an earlier run finished,
            ' so the type is skipped with a warning and True is returned, letting a caller that
            ' treats False as an error carry on.
            UserMessage.MessageWarning("Type de cotisation déjà traité", "Le type de cotisation n°{0} a déjà été traité et sera ignoré lors de ce traitement.", typeCot.IdTypeCotisation)
            Return True
        End If

        ' The CIE prestation must resolve before anything is written; without it the function
        ' stops before creating the new type.
        Dim prestCIE As Prestation = Traitement25_GetPrestationCIE(typeCot)
        If prestCIE Is Nothing Then
            UserMessage.MessageCritical("Prestation CIE non trouvée !", "La prestation CIE pour l'espèce '{0}' n'est pas définie.", typeCot.CodeEspece)
            Return False
        End If


        ' DELETE statements for the original CVO articles are queued here and executed only at the
        ' very end, so the base type keeps those articles in the database while its contributions
        ' are processed.
        Dim stkCmdInternal As New Stack(Of String)

        ' Distinct billing request codes met in the loop; each is recalculated once after all
        ' contributions are done, even when several invoices belong to it.
        Dim ensRegroupements As New HashSet(Of Integer)

        'Création de la nouvelle cotisation
        Dim paramCvo As ParamCvo = ParamCvo.NewInstance()


        'Recherche du plus grand numéro d'un groupement
        Dim idGroupe As Integer = 0
        ' Group numbers continue after the highest existing one: if MAX returns 57, the first
        ' contribution gets group 58, the next 59. On an empty table MAX yields NULL, read as
        ' DBNull, so numbering starts from 0.
        Dim objRetour = db.ExecuteScalar(CommandType.Text, "SELECT MAX(IdGroupe) FROM dbo.FAC_LIAISON_COTISATION")
        If objRetour IsNot DBNull.Value Then idGroupe = CInt(objRetour)


        StatusSetInfo(FormIcons.Processing, "{0} - Création de la nouvelle cotisation CIE", typeCot.Libelle)
        ' The CIE type copies the base type's campaign, species, selection settings and sub-type,
        ' but takes the given organisme and the CIE prestation, and its label gets the suffix "
        ' (CIE)".
        Dim typeCotCIE = New TypeCotisation() With {.Campagne = typeCot.Campagne, .Espece = typeCot.Espece, .Organisme = org, .Prestation = prestCIE, .Libelle = typeCot.Libelle & " (CIE)", .ModeSelection = typeCot.ModeSelection, .DepartementSelection = typeCot.DepartementSelection, .SousTypeCotisation = typeCot.SousTypeCotisation, .CodeOrganismePrestation = typeCot.CodeOrganismePrestation, .DateRechercheActifOC = typeCot.DateRechercheActifOC}


        'Suppression des articles
        For Each item In typeCot.Articles
            ' Only articles counted in CVO mode move to the CIE type: each becomes a fresh article
            ' with the same mode, tariff, fixed quantity and optional flags, while the original is
            ' queued for deletion.
            If item.ModeDecompteEstCvo Then
                Dim nouveau As New TypeCotisationArticle() With {.ModeDecompte = item.ModeDecompte, .TarifArticle = item.TarifArticle, .QuantiteFixe = item.QuantiteFixe, .Facultatif = item.Facultatif, .FacultatifActiveDefaut = item.FacultatifActiveDefaut}
                typeCotCIE.Articles.Add(nouveau)

                stkCmdInternal.Push("DELETE FROM dbo.FAC_TYPE_COTIS_ARTICLES WHERE IdTypeCotisationArticle={0};".ToFormatInvariant(item.IdTypeCotisationArticle))
            End If
        Next

        ' The CIE type is saved before any contribution is created against it; a failed save stops
        ' with nothing else written by this function.
        If Not typeCotCIE.SaveToDatabase() Then Return False


        StatusSetInfo(FormIcons.Import, "{0} - Chargement des cotisations", typeCot.Libelle)
        Dim ClnCBase As CotisationCollection = CotisationCollection.Load(typeCot, False)


        Dim compteur As Integer = 0
        ' One progress step per base contribution. idGroupe advances even for a twin that is later
        ' dropped, so group numbers can have gaps.
        ProgressBarInitialize(ClnCBase.Count)


        For Each CCB In ClnCBase
            compteur += 1
            idGroupe += 1
            ProgressBarSetValue(compteur)
            StatusSetInfo(FormIcons.Processing, "{0} - Traitement de la cotisation n°{1}", typeCot.Libelle, CCB.IdComplementCotisation)

            ' The CIE twin takes the base contribution's value date and invoice type, then the
            ' descriptive and computed fields below, so both start with identical counts.
            Dim nouvAnim = New Cotisation(typeCotCIE) With {.DateValeur = CCB.DateValeur, .TypeFacture = CCB.TypeFacture}

            'Propriétés Basiques de Cotisation
            nouvAnim.ModeNombreBovins = CCB.ModeNombreBovins
            nouvAnim.CodeOrganismePrestation = CCB.CodeOrganismePrestation
            nouvAnim.NumeroTiers = CCB.NumeroTiers
            nouvAnim.Annee = CCB.Annee
            nouvAnim.Organisme = CCB.Organisme
            nouvAnim.Commentaire = CCB.Commentaire
            nouvAnim.Categorie = CCB.Categorie
            nouvAnim.AdherantNotificationElectronique = CCB.AdherantNotificationElectronique

            'Propriétés calculées
            nouvAnim.SecteurCL = CCB.SecteurCL
            nouvAnim.NombreBovins = CCB.NombreBovins
            nouvAnim.UbeVache = CCB.UbeVache
            nouvAnim.UbeAutreBovins = CCB.UbeAutreBovins
            nouvAnim.AnneeRecensementOC = CCB.AnneeRecensementOC
            nouvAnim.OvinsLaitReproducteurs = CCB.OvinsLaitReproducteurs
            nouvAnim.OvinsViandeReproducteurs = CCB.OvinsViandeReproducteurs
            nouvAnim.OvinsLaitNesAnneePassee = CCB.OvinsLaitNesAnneePassee
            nouvAnim.OvinsViandeNesAnneePassee = CCB.OvinsViandeNesAnneePassee
            nouvAnim.OvinsEngraissesAnneePassee = CCB.OvinsEngraissesAnneePassee
            nouvAnim.CaprinsLaitReproducteurs = CCB.CaprinsLaitReproducteurs
            nouvAnim.CaprinsViandeReproducteurs = CCB.CaprinsViandeReproducteurs
            nouvAnim.CaprinsLaitNesAnneePassee = CCB.CaprinsLaitNesAnneePassee
            nouvAnim.CaprinsViandeNesAnneePassee = CCB.CaprinsViandeNesAnneePassee
            nouvAnim.CaprinsEngraissesAnneePassee = CCB.CaprinsEngraissesAnneePassee
            nouvAnim.AvecCieEquarrissage = CCB.AvecCieEquarrissage
            nouvAnim.AvecForfaitCie = CCB.AvecForfaitCie
            nouvAnim.EspeceRegroupement = CCB.EspeceRegroupement

            If Not nouvAnim.SaveToDatabase() Then Return False
            ' After saving, the twin's DtCreation is overwritten by direct SQL with the base
            ' contribution's creation date, so the copy dates from its source.
            If Not db.ExecuteNonQuery(CommandType.Text, "UPDATE dbo.FAC_COMPL_COTISATION SET DtCreation='{0}' WHERE IdComplCotisation={1};".ToFormat(db.FormatSqlDate(CCB.DateCreation), nouvAnim.IdComplementCotisation)).Success Then Return False


            'Supprimer des articles de la cotisation de base
            CCB.UbeVache = 0
            CCB.UbeAutreBovins = 0
            CCB.AnneeRecensementOC = Nothing
            CCB.OvinsLaitReproducteurs = 0
            CCB.OvinsViandeReproducteurs = 0
            CCB.OvinsLaitNesAnneePassee = 0
            CCB.OvinsViandeNesAnneePassee = 0
            CCB.OvinsEngraissesAnneePassee = 0
            CCB.CaprinsLaitReproducteurs = 0
            CCB.CaprinsViandeReproducteurs = 0
            CCB.CaprinsLaitNesAnneePassee = 0
            CCB.CaprinsViandeNesAnneePassee = 0
            CCB.CaprinsEngraissesAnneePassee = 0
            CCB.AvecCieEquarrissage = False
            CCB.AvecForfaitCie = False

            ' The base is saved after its livestock counts, census year and both CIE flags are
            ' cleared; NombreBovins, SecteurCL and the basic fields keep their values.
            If Not CCB.SaveToDatabase() Then Return False

            ' Each invoice is regenerated from its contribution as just saved, then read back
            ' through the Facture property.
            CCB.RegenererFacture()
            Dim fctCIEBase As Facture = CCB.Facture

            nouvAnim.RegenererFacture()
            Dim fctCIEMI As Facture = nouvAnim.Facture


            ' The twin's invoice receives the base invoice's creation timestamp, time included,
            ' mirroring the contribution date copy above.
            If Not db.ExecuteNonQuery(CommandType.Text, "UPDATE dbo.FAC_FACTURE SET DtCreation='{0}' WHERE IdFacture={1};".ToFormat(db.FormatSqlDate(fctCIEBase.DateCreationWithTime), fctCIEMI.IdFacture)).Success Then Return False


            ' A twin invoice with no articles means nothing is billable on the CIE side: the twin
            ' is deleted and skips the linking, billing and cancellation steps, while the base
            ' stays saved with its counts cleared.
            If fctCIEMI.Articles.Count = 0 Then
                'Suppression
                nouvAnim.Delete()
                If Not nouvAnim.SaveToDatabase() Then Return False
                'On passe à l'enregistrement suivant
                Continue For
            End If


            'maintenance de variables dans la table FAC_FACTURE ET FAC_COMPLEMENT_COTISATION et FAC_LIAISON_COTISATION
            'Utilisateur qui a créé la facture initiale
            If Not db.ExecuteNonQuery(CommandType.Text, "UPDATE dbo.FAC_FACTURE SET UserCreation=@UserCreation WHERE IdFacture={0};".ToFormat(fctCIEMI.IdFacture), New SqlParameter("@UserCreation", If(fctCIEBase.UserCreation, String.Empty))).Success Then Return False
            ' The direct SQL bypasses the loaded invoice object, so it is reloaded to see the
            ' copied UserCreation; a null creator is stored as an empty string.
            fctCIEMI.Reload()


            'Insertion de la liaison entre cotisation de base et CIE 2025
            If Not db.ExecuteNonQuery(CommandType.Text, "INSERT INTO dbo.FAC_LIAISON_COTISATION (IdGroupe, CdCotisation) VALUES ({0}, {1});".ToFormat(idGroupe, CCB.IdComplementCotisation)).Success Then Return False
            ' Two FAC_LIAISON_COTISATION rows sharing one IdGroupe tie the base contribution to
            ' its twin, e.g. group 58 holding both ids.
            If Not db.ExecuteNonQuery(CommandType.Text, "INSERT INTO dbo.FAC_LIAISON_COTISATION (IdGroupe, CdCotisation) VALUES ({0}, {1});".ToFormat(idGroupe, nouvAnim.IdComplementCotisation)).Success Then Return False


            'Traitement de la facturation si nécessaire 
            If fctCIEBase.DateMiseFacturation <> DateTime.MinValue Then
                ' If the base invoice was put into billing (its date is not DateTime.MinValue),
                ' the twin gets the same billing date and payment deadline with the shared
                ' ParamCvo instance, then is saved and reloaded.
                fctCIEMI.MettreFacturation(fctCIEBase.DateMiseFacturation, fctCIEBase.DateLimitePaiement, paramCvo)
                If Not fctCIEMI.SaveToDatabase() Then Return False
                fctCIEMI.Reload()
            End If

            'Si je sais que la cotisation des animaux territoriaux a été retestée donc il faut que je traite la mise à jour de la demande de facturation
            If fctCIEBase.DemandeFacturation IsNot Nothing Then
                'Mise à jour de la demande de facturation
                If Not db.ExecuteNonQuery(CommandType.Text, "UPDATE dbo.FAC_FACTURE SET CdDemandeFact='{0}' WHERE IdFacture={1};".ToFormat(fctCIEBase.CodeDemandeFacturation, fctCIEMI.IdFacture)).Success Then Return False
                ' The billing request code is copied by SQL onto the twin invoice, which is
                ' reloaded, and the code is recorded so that request's balance is recalculated
                ' after the loop.
                fctCIEMI.Reload()

                'Sauvegarde de la demande de facturation et de la demande à refaire
                If Not ensRegroupements.Contains(fctCIEBase.CodeDemandeFacturation) Then ensRegroupements.Add(fctCIEBase.CodeDemandeFacturation)
            End If

            'Mise à jour des articles correspond à l'OC
            Dim bellemexCleRdo As String = If(fctCIEBase.Articles.Count > 0, fctCIEBase.Articles(0).BellemexCleRdo, Nothing)
            ' The key comes only from the base invoice's first article. When present, each twin
            ' article gets it with "_CVO" appended, e.g. "K12" becomes "K12_CVO". No articles or
            ' an empty key leaves the twin articles unchanged.
            If Not String.IsNullOrEmpty(bellemexCleRdo) Then
                Dim bellemexCIE As String = bellemexCleRdo & "_CVO"

                For Each artCIEMI In fctCIEMI.Articles
                    If Not db.ExecuteNonQuery(CommandType.Text, "UPDATE dbo.FAC_ARTICLE SET BellemexCleRdo=@BellemexCleRdo WHERE IdArticle={0};".ToFormat(artCIEMI.IdArticle), New SqlParameter("@BellemexCleRdo", bellemexCIE)).Success Then Return False
                Next
            End If

            'REAFFECTER LA CHECKBOX ANNULÉE SUR LA FACTURE TERRITOIRE
            'ON REFAIT LE BILAN
            If fctCIEBase.Annule Then
                ' User and reason are kept in locals and given to the twin. The base invoice is
                ' then un-cancelled, its contribution reloaded, totals recalculated and saved, and
                ' only then re-cancelled, so the recalculation runs on a non-cancelled invoice.
                Dim userAnnulation As String = fctCIEBase.UserAnnulation
                Dim motifAnnulation As String = fctCIEBase.MotifAnnulation

                fctCIEMI.Annule = True
                fctCIEMI.UserAnnulation = userAnnulation
                fctCIEMI.MotifAnnulation = motifAnnulation
                If Not fctCIEMI.SaveToDatabase() Then Return False
                nouvAnim.Reload()

                fctCIEBase.Annule = False
                If Not fctCIEBase.SaveToDatabase() Then Return False
                CCB.Reload()


                'Mettre à jour les totaux de la cotisation initiale sans les montants de CIE Equarrissage
                CCB.RecalculTotaux()
                If Not CCB.SaveToDatabase() Then Return False


                fctCIEBase.Annule = True
                fctCIEBase.UserAnnulation = userAnnulation
                fctCIEBase.MotifAnnulation = motifAnnulation
                If Not fctCIEBase.SaveToDatabase() Then Return False
            End If

            'Mettre à jour les totaux de la cotisation initiale sans les montants de CIE Equarrissage
            CCB.RecalculTotaux()
            ' Runs for every kept twin, cancelled or not; regenerating after the recalculation
            ' refreshes each invoice from the final totals before saving.
            CCB.RegenererFacture()
            If Not CCB.SaveToDatabase() Then Return False

            'Mettre à jour les totaux de la cotisation CIE avec les montants de CIE Equarrissage
            nouvAnim.RecalculTotaux()
            nouvAnim.RegenererFacture()
            If Not nouvAnim.SaveToDatabase() Then Return False
        Next

        compteur = 0


        'Mise au point des demandes de facturations (regroupement)
        ProgressBarInitialize(ensRegroupements.Count)
        ' Each recorded billing request is loaded, its balance recalculated and saved once; a
        ' failed save stops the function with False.
        For Each codeReconductible As Integer In ensRegroupements
            compteur += 1
            ProgressBarSetValue(compteur)
            StatusSetInfo(FormIcons.Processing, "{0} - Actualisation de la demande de facturation n°{1}", typeCot.Libelle, codeReconductible)
            Dim df As DemandeFacturation = DemandeFacturation.Load(codeReconductible)
            df.RecalculateBilan()
            If Not df.SaveToDatabase() Then Return False
        Next

        ProgressBarReset()

        ' Queued article deletions run only now, last queued first; a failed statement returns
        ' False and leaves the remaining deletions unexecuted.
        StatusSetInfo(FormIcons.Processing, "{0} - Finalisation", typeCot.Libelle)
        'je regarde maintenant s'il y a des instructions SQL à exécuter pour la maintenance 
        While stkCmdInternal.Count > 0
            'je récupère la dernière instruction à exécuter
            Dim instruction = stkCmdInternal.Pop
            'je l'exécute
            If Not db.ExecuteNonQuery(CommandType.Text, instruction).Success Then Return False
        End While
        'Ajouter la ligne de maintenance

        Dim sqlRequete As String = "INSERT INTO dbo.FAC_MAINTENANCE (TypeOperation, IdEntite, DtTermine) VALUES ('SPLIT_CIE', {0}, '{1}');"
        ' Both markers share one timestamp. Marking the CIE type too makes the check at the top
        ' skip it if the function is later called with that type.
        Dim maintenant As DateTime = DateTime.Now
        'Sur la cotisation de base
        If Not db.ExecuteNonQuery(CommandType.Text, sqlRequete.ToFormatInvariant(typeCot.IdTypeCotisation, db.FormatSqlDate(maintenant))).Success Then Return False
        'Sur la cotisation CIE
        If Not db.ExecuteNonQuery(CommandType.Text, sqlRequete.ToFormatInvariant(typeCotCIE.IdTypeCotisation, db.FormatSqlDate(maintenant))).Success Then Return False


        StatusClearInfo()

        ' Reached only when every save and statement above succeeded; any earlier failure returns
        ' False without undoing what was already written.
        Return True
    End Function

#End Region

    ''' <summary>
    ''' Runs the 2026 split on a single data worker inside one transaction: the user confirms, the
    ''' 2026 "MI" type for organisme CAIAE is loaded and split, success commits, and a False result
    ''' jumps to ErrTraitement for rollback.
    ''' </summary>
    Private Sub Traitement26()
        Using db = InterServicesDataWorker.NewInstance
            CursorSetHourglass()
            Dim org = Organisme.GetOrganisme("CAIAE")

            ' The returned Guid identifies the transaction for the commit or rollback below.
            Dim idTrans As Guid = db.BeginTransaction

            ' Answering No skips the split but still reaches the commit and the success message.
            If UserMessage.MessageQuestion(MessageQuestionType.YesNo, "Cotisation bovine/ovine/caprine 2026", "Voulez-vous traiter la cotisation bovine/ovine/caprine 2026 ?") = UserMessageResponse.Yes Then
                Dim typeCot As TypeCotisation

                ' The type is looked up by year 2026, species "MI", the organisme id, a
                ' Departement value cast from 1042 and the code "COMI".
                typeCot = TypeCotisation.Load(New Annee(2026), "MI", org.IdOrganisme, CType(1042, Departement), "COMI")
                If Not Traitement26_SplitCotisation(db, org, typeCot) Then GoTo ErrTraitement
            End If


            ' The TypeCotisation dictionary is reset after both commit and rollback.
            db.CommitTransaction(idTrans)
            TypeCotisation.ResetDictionary()


            CursorSetDefaut()
            UserMessage.MessageInformation("TRAITEMENT TERMINE AVEC SUCCES", "Le traitement s'est terminé avec succès.")

            ' Exit Sub keeps the success path from falling into the error block below.
            Exit Sub
ErrTraitement:
            ' The error path rolls back the whole transaction, then resets status, progress bar
            ' and cursor before reporting; the Using block still disposes the data worker.
            db.RollbackTransaction(idTrans)
            TypeCotisation.ResetDictionary()
            StatusClearInfo()
            ProgressBarReset()
            CursorSetDefaut()
            UserMessage.MessageCritical("TRAITEMENT TERMINE EN ERREUR", "Une erreur s'est produite pendant le traitement ce qui a entrainé l'annulation de ce traitement.")
        End Using
    End Sub

#Region "Traitement 26 : Split cotisation 2026 pour création de la cotisation CIE 2026"

    ''' <summary>
    ''' Maps the type's species to its CIE prestation, resetting the Prestation dictionary before
    ''' the lookup. Only "MI" is handled, looked up as "CIE_MI" under the type's organisme. Any
    ''' other species shows a critical message and returns Nothing, as does a null type.
    ''' </summary>
    Private Function Traitement26_GetPrestationCIE(typeCot As TypeCotisation) As Prestation
        If typeCot Is Nothing Then Return Nothing

        Prestation.ResetDictionary()
        Dim prestationCIE As Prestation
        Dim nomPrestation As String
        Select Case typeCot.CodeEspece
            Case "MI"
                nomPrestation = "CIE_MI"
                prestationCIE = Prestation.GetPrestation(typeCot.Organisme, nomPrestation)
                Return prestationCIE
            Case Else
                UserMessage.MessageCritical("Espèce non reconnue !", "L'espèce '{0}' n'est pas reconnue.", typeCot.CodeEspece)
                Return Nothing
        End Select
    End Function

#End Region

End Class
End Namespace
