' Two one-off maintenance routines on the DiversTraitements form. Traitement21 reloads every
' bordereau, billing request, ATM bordereau and ATM debt-transfer bordereau of organisme 'CAIAE'
' whose year column is >= '21', recalculates each one and saves it, in four phases that share the
' progress bar and status line. Traitement22 opens one transaction on its data worker and calls
' Traitement22_SplitCotisation for the BO cotisation type, then for the OC type, both from
' campaign 2023. Each split moves the CVO articles to a new CIE cotisation type that bills a
' prestation from Traitement22_GetPrestationCIE, copies every cotisation onto that type, rebuilds
' and links the invoices, and records the work in FAC_MAINTENANCE. If either split returns False,
' the transaction is rolled back.
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Criteria
Imports GallaTor.Objets.References
Imports GallaTor.Data.SqlServer
Imports GallaTor.Extensions
Imports GallaTor.NetFx
Imports GallaTor.UI.Core
Imports Lordaren.Facturation.Data
Imports Lordaren.Facturation.Objets
Imports Lordaren.InterServices.Data
Imports Lordaren.InterServices.Objets
Imports Microsoft.Data.SqlClient

Namespace Forms.Maintenance
    Partial Public NotInheritable Class DiversTraitements
        Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

#Region " TRAITEMENT 21 "

        Private Sub Traitement21()
            ' No transaction is begun in this routine. An exception in a later phase therefore
            ' does not undo the rows that earlier phases already saved.
            Using db As InterServicesDataWorker = InterServicesDataWorker.NewInstance
                Dim src As DataTable
                Dim numTrt As Integer

                ' **********************************
                ' *** ACTUALISATION DES BORDEREAUX
                ' **********************************

                src = db.GetDataTable(CommandType.Text, "SELECT IdBordereau FROM dbo.FAC_BORDEREAU WHERE (AnneeCompta>='21' AND CdOrganisme='CAIAE');")
                ' The bar is re-initialised with each phase's row count, so it restarts for every
                ' phase. numTrt counts from 1, so with 3 rows the bar shows 1, 2 and 3 of 3 and
                ' ends full.
                Me.ProgressBarInitialize(src.Rows.Count)
                numTrt = 0
                For Each rowSrc As DataRow In src.Rows
                    numTrt += 1

                    Me.ProgressBarSetValue(numTrt)
                    ' The id is read with CInt, so the query must return a non-null integer id for
                    ' every row.
                    Dim idBordereau As Integer = CInt(rowSrc("IdBordereau"))

                    Me.StatusSetInfo(FormIcons.Processing, "Phase 1/4 - Traitement du bordereau n°{0} en cours ...", idBordereau)
                    Dim bordereau As Bordereau = Bordereau.Load(idBordereau)
                    ' Totals are recomputed in memory first, and the save that follows is what
                    ' writes them back to the database.
                    bordereau.CalculerTotaux()
                    bordereau.SaveToDatabase()
                Next rowSrc

                ' **********************************
                ' *** ACTUALISATION DES DEMANDES
                ' **********************************

                src = db.GetDataTable(CommandType.Text, "SELECT IdDemFact FROM dbo.FAC_DEMANDE_FACTURATION WHERE (Annee>='21' AND CdOrganisme='CAIAE');")
                Me.ProgressBarInitialize(src.Rows.Count)
                numTrt = 0
                For Each rowSrc As DataRow In src.Rows
                    numTrt += 1

                    Me.ProgressBarSetValue(numTrt)
                    Dim idDem As Integer = CInt(rowSrc("IdDemFact"))

                    Me.StatusSetInfo(FormIcons.Processing, "Phase 2/4 - Traitement de la demande de facturation n°{0} en cours ...", idDem)
                    Dim dem As DemandeFacturation = DemandeFacturation.Load(idDem)
                    ' The request's bilan is recomputed from its current data before saving. It
                    ' plays the role that CalculerTotaux plays for the bordereaux.
                    dem.RecalculateBilan()
                    dem.SaveToDatabase()
                Next rowSrc

                ' **********************************
                ' *** ACTUALISATION DES BORDEREAUX ATM
                ' **********************************

                src = db.GetDataTable(CommandType.Text, "SELECT IdBordereauATM FROM dbo.FAC_BORDEREAU_ATM WHERE (AnneeCompta>='21' AND CdOrganisme='CAIAE');")
                Me.ProgressBarInitialize(src.Rows.Count)
                numTrt = 0
                For Each rowSrc As DataRow In src.Rows
                    numTrt += 1

                    Me.ProgressBarSetValue(numTrt)
                    Dim idBordAtm As Integer = CInt(rowSrc("IdBordereauATM"))

                    Me.StatusSetInfo(FormIcons.Processing, "Phase 3/4 - Traitement du bordereau ATM n°{0} en cours ...", idBordAtm)
                    Dim bordereau As BordereauAtm = BordereauAtm.Load(idBordAtm)
                    bordereau.CalculerTotaux()
                    bordereau.SaveToDatabase()
                Next rowSrc

                ' ********************************************
                ' *** ACTUALISATION DES BORDEREAUX DE TRANSF DE DETTE
                ' ********************************************

                src = db.GetDataTable(CommandType.Text, "SELECT IdTransfertDetteAtm FROM dbo.FAC_TRANSFERT_DETTE_ATM WHERE (AnneeCompta>='21' AND CdOrganisme='CAIAE');")
                Me.ProgressBarInitialize(src.Rows.Count)
                numTrt = 0
                For Each rowSrc As DataRow In src.Rows
                    numTrt += 1

                    Me.ProgressBarSetValue(numTrt)
                    Dim idBordAtm As Integer = CInt(rowSrc("IdTransfertDetteAtm"))

                    Me.StatusSetInfo(FormIcons.Processing, "Phase 4/4 - Traitement du bordereau de transfert de dette ATM n°{0} en cours ...", idBordAtm)
                    Dim bordereau As BordereauTransDetteAtm = BordereauTransDetteAtm.Load(idBordAtm)
                    bordereau.CalculerTotaux()
                    bordereau.SaveToDatabase()
                Next rowSrc

                ' The bar and status are cleared once, after all four phases, and then the end
                ' message is shown.
                Me.ProgressBarReset()
                Me.StatusClearInfo()
                UserMessage.MessageInformation("Fin de maintenance", "L'opération de maintenance est terminée.")
            End Using
        End Sub

#End Region

#Region " TRAITEMENT 22 "

        Private Sub Traitement22()
            Using db As InterServicesDataWorker = InterServicesDataWorker.NewInstance

                ' The hourglass is reset on both the success path and the rollback path below.
                Me.CursorSetHourglass()
                Dim org As Organisme = Organisme.GetOrganisme("CAIAE")
                ' The returned id identifies this transaction for the matching CommitTransaction
                ' or RollbackTransaction call. It covers the statements issued through db in both
                ' splits.
                Dim idTrans As Guid = db.BeginTransaction()

                ' ************** BO ******************

                Dim typeCotBO As TypeCotisation = TypeCotisation.Load(New Annee(2023), "BO", org.IdOrganisme, CType(1042, Departement), "COBO")
                ' OC is attempted only if BO returns True. An already-processed BO type also
                ' returns True, so a rerun skips BO and still goes on to OC.
                If Me.Traitement22_SplitCotisation(db, org, typeCotBO) Then

                    ' ************** OC ******************

                    Dim typeCotOC As TypeCotisation = TypeCotisation.Load(New Annee(2023), "OC", org.IdOrganisme, CType(1042, Departement), "COOC")
                    If Me.Traitement22_SplitCotisation(db, org, typeCotOC) Then

                        db.CommitTransaction(idTrans)
                        ' The TypeCotisation dictionary is reset on both the commit and rollback
                        ' paths. Later lookups therefore do not reuse entries built during this
                        ' run.
                        TypeCotisation.ResetDictionary()
                        Me.CursorSetDefaut()
                        UserMessage.MessageInformation("TRAITEMENT TERMINE AVEC SUCCES", "Le traitement s'est terminé avec succès.")
                        ' Exit Sub skips the rollback block. The Using block still disposes db.
                        Exit Sub

                    End If

                End If

                ' Reached when either split returns False, including a missing or unsaved CIE
                ' prestation and any failed SQL or save.
                db.RollbackTransaction(idTrans)
                TypeCotisation.ResetDictionary()
                Me.StatusClearInfo()
                Me.ProgressBarReset()
                Me.CursorSetDefaut()
                UserMessage.MessageCritical("TRAITEMENT TERMINE EN ERREUR", "Une erreur s'est produite pendant le traitement ce qui a entrainé l'annulation de ce traitement.")

            End Using
        End Sub

        ''' <summary>
        ''' Finds the CIE prestation for the type's species: CIE_BOV for "BO" and CIE_OC for "OC",
        ''' looked up by organisme and code. An existing prestation is returned as found. Otherwise
        ''' one is built with category IPGBO or IPGOC, validity from 1 January 2023, special type
        ''' COBO or COOC, a zero auto-debit discount and group IPG, then saved and read back. An
        ''' unknown species shows an error and returns Nothing.
        ''' </summary>
        Private Function Traitement22_GetPrestationCIE(typeCot As TypeCotisation) As Prestation
            If typeCot Is Nothing Then Return Nothing

            ' The dictionary is reset before the lookup so GetPrestation does not return an entry
            ' loaded before this call.
            Prestation.ResetDictionary()
            Dim prest As Prestation
            Dim cdPrest As String

            Select Case typeCot.CodeEspece
                Case "BO"
                    cdPrest = "CIE_BOV"
                    prest = Prestation.GetPrestation(typeCot.Organisme, cdPrest)
                    If prest IsNot Nothing Then Return prest
                    prest = New Prestation() With
                        {
                            .CodePrestation = cdPrest,
                            .Categorie = CategoriePrestation.GetCategoriePrestation(typeCot.Organisme, "IPGBO"),
                            .LibellePrestation = "Cotisation CIE Bovine",
                            .LibellePrestationForPrint = "Cotisation CIE Bovine",
                            .DateDebutValidite = New Date(2023, 1, 1),
                            .TypeSpecial = "COBO",
                            .TauxRemisePrelAuto = 0,
                            .Groupe = "IPG"
                        }
                Case "OC"
                    cdPrest = "CIE_OC"
                    prest = Prestation.GetPrestation(typeCot.Organisme, cdPrest)
                    If prest IsNot Nothing Then Return prest
                    prest = New Prestation() With
                        {
                            .CodePrestation = cdPrest,
                            .Categorie = CategoriePrestation.GetCategoriePrestation(typeCot.Organisme, "IPGOC"),
                            .LibellePrestation = "Cotisation CIE Ovine/Caprine",
                            .LibellePrestationForPrint = "Cotisation CIE Ovine/Caprine",
                            .DateDebutValidite = New Date(2023, 1, 1),
                            .TypeSpecial = "COOC",
                            .TauxRemisePrelAuto = 0,
                            .Groupe = "IPG"
                        }
                Case Else
                    UserMessage.MessageCritical("Espèce non reconnue !", "L'espèce '{0}' n'est pas reconnue.", typeCot.CodeEspece)
                    Return Nothing
            End Select

            ' A failed save returns Nothing, which the caller reports as a missing prestation
            ' before aborting. After a successful save the dictionary is reset and the prestation
            ' is fetched by code again, so the caller gets the stored record.
            If Not prest.SaveToDatabase() Then Return Nothing
            Prestation.ResetDictionary()
            Return Prestation.GetPrestation(typeCot.Organisme, cdPrest)
        End Function

        ''' <summary>
        ''' Returns True when the split finished or had already been done, and False on any failure.
        ''' A False makes Traitement22 roll back the whole transaction. A null organisme or type
        ''' fails at once.
        ''' </summary>
        Private Function Traitement22_SplitCotisation(db As InterServicesDataWorker, org As Organisme, typeCot As TypeCotisation) As Boolean
            If org Is Nothing Then Return False
            If typeCot Is Nothing Then Return False

            ' A SPLIT_CIE row keyed by the type id marks a finished split. Such rows are written
            ' at the end for both the original type and the new CIE type, so rerunning on either
            ' type only warns and returns True.
            Const sqlChkDone As String = "SELECT DtTermine FROM dbo.FAC_MAINTENANCE WHERE ((TypeOperation='SPLIT_CIE') AND (IdEntite={0}))"
            Dim chkDone As DataTable = db.GetDataTable(CommandType.Text, sqlChkDone.ToFormatInvariant(typeCot.IdTypeCotisation))
            If chkDone.Rows.Count > 0 Then
                UserMessage.MessageWarning("Type de cotisation déjà traité", "Le type de cotisation n°{0} a déjà été traité et sera ignoré lors de ce traitement.", typeCot.IdTypeCotisation)
                Return True
            End If

            ' *** DEFINITION DE LA PRESTATION CIE ***

            Dim prestCIE As Prestation = Traitement22_GetPrestationCIE(typeCot)
            If prestCIE Is Nothing Then
                UserMessage.MessageCritical("Prestation CIE non trouvée !", "La prestation CIE pour l'espèce '{0}' n'est pas définie.", typeCot.CodeEspece)
                Return False
            End If

            ' *** PRÉPARATION ***

            Dim stack As New Stack(Of String)
            ' Holds the distinct billing requests touched by the copied invoices, so each one is
            ' recalculated once.
            Dim dems As New HashSet(Of Integer)

            ' *** CRÉATION DE LA NOUVELLE COTISATION CIE ***

            Dim paramCvo As ParamCvo = ParamCvo.NewInstance()
            ' Group numbers continue from the current MAX(IdGroupe). An empty table gives DBNull
            ' and a start of 0. The number is incremented before each cotisation, so if the max is
            ' 57 the first pair gets 58. Cotisations that are later skipped still use up a number.
            Dim numLiaison As Integer = 0
            Dim fromDb As Object = db.ExecuteScalar(CommandType.Text, "SELECT MAX(IdGroupe) FROM dbo.FAC_LIAISON_COTISATION")
            If fromDb IsNot DBNull.Value Then numLiaison = CInt(fromDb)

            Me.StatusSetInfo(FormIcons.Processing, "{0} - Création de la nouvelle cotisation CIE", typeCot.Libelle)
            ' The new type copies the campaign, species and selection settings of the original. It
            ' bills the CIE prestation instead and adds " (CIE)" to the label.
            Dim typeCotCIE As New TypeCotisation() With
            {
                .Campagne = typeCot.Campagne,
                .Espece = typeCot.Espece,
                .Organisme = org,
                .Prestation = prestCIE,
                .Libelle = typeCot.Libelle & " (CIE)",
                .ModeSelection = typeCot.ModeSelection,
                .DepartementSelection = typeCot.DepartementSelection,
                .SousTypeCotisation = typeCot.SousTypeCotisation,
                .CodeOrganismePrestation = typeCot.CodeOrganismePrestation,
                .DateRechercheActifOC = typeCot.DateRechercheActifOC
            }

            ' Only articles whose counting mode is CVO are copied. Each copied original is queued
            ' for deletion, so after finalisation the original type keeps only its non-CVO
            ' articles.
            For Each art As TypeCotisationArticle In typeCot.Articles
                If art.ModeDecompteEstCvo Then
                    Dim newArt As New TypeCotisationArticle() With
                    {
                        .ModeDecompte = art.ModeDecompte,
                        .TarifArticle = art.TarifArticle,
                        .QuantiteFixe = art.QuantiteFixe,
                        .Facultatif = art.Facultatif,
                        .FacultatifActiveDefaut = art.FacultatifActiveDefaut
                    }
                    typeCotCIE.Articles.Add(newArt)
                    stack.Push("DELETE FROM dbo.FAC_TYPE_COTIS_ARTICLES WHERE IdTypeCotisationArticle={0};".ToFormatInvariant(art.IdTypeCotisationArticle))
                End If
            Next art

            ' The new type is saved before any cotisation is created, so new
            ' Cotisation(typeCotCIE) and the final FAC_MAINTENANCE insert have its id.
            If Not typeCotCIE.SaveToDatabase() Then Return False

            ' *** RECUPERATION DES COTISATIONS ***

            Me.StatusSetInfo(FormIcons.Import, "{0} - Chargement des cotisations", typeCot.Libelle)
            Dim cots As CotisationCollection = CotisationCollection.Load(typeCot, False)
            Me.ProgressBarInitialize(cots.Count)
            Dim numTrt As Integer

            For Each ancCot As Cotisation In cots
                numTrt += 1
                numLiaison += 1

                Me.ProgressBarSetValue(numTrt)
                Me.StatusSetInfo(FormIcons.Processing, "{0} - Traitement de la cotisation n°{1}", typeCot.Libelle, ancCot.IdComplementCotisation)
                ' The new cotisation takes its value date, invoice type, header fields and all
                ' livestock counts and CIE flags from the old one.
                Dim newCot As Cotisation = New Cotisation(typeCotCIE) With
                {
                    .DateValeur = ancCot.DateValeur,
                    .TypeFacture = ancCot.TypeFacture
                }
                newCot.ModeNombreBovins = ancCot.ModeNombreBovins
                newCot.CodeOrganismePrestation = ancCot.CodeOrganismePrestation
                newCot.NumeroTiers = ancCot.NumeroTiers
                newCot.Annee = ancCot.Annee
                newCot.Organisme = ancCot.Organisme
                newCot.Commentaire = ancCot.Commentaire
                newCot.Categorie = ancCot.Categorie
                newCot.AdherantNotificationElectronique = ancCot.AdherantNotificationElectronique
                newCot.SecteurCL = ancCot.SecteurCL
                newCot.NombreBovins = ancCot.NombreBovins
                newCot.UbeVache = ancCot.UbeVache
                newCot.UbeAutreBovins = ancCot.UbeAutreBovins
                newCot.AnneeRecensementOC = ancCot.AnneeRecensementOC
                newCot.OvinsLaitReproducteurs = ancCot.OvinsLaitReproducteurs
                newCot.OvinsViandeReproducteurs = ancCot.OvinsViandeReproducteurs
                newCot.OvinsLaitNesAnneePassee = ancCot.OvinsLaitNesAnneePassee
                newCot.OvinsViandeNesAnneePassee = ancCot.OvinsViandeNesAnneePassee
                newCot.OvinsEngraissesAnneePassee = ancCot.OvinsEngraissesAnneePassee
                newCot.CaprinsLaitReproducteurs = ancCot.CaprinsLaitReproducteurs
                newCot.CaprinsViandeReproducteurs = ancCot.CaprinsViandeReproducteurs
                newCot.CaprinsLaitNesAnneePassee = ancCot.CaprinsLaitNesAnneePassee
                newCot.CaprinsViandeNesAnneePassee = ancCot.CaprinsViandeNesAnneePassee
                newCot.CaprinsEngraissesAnneePassee = ancCot.CaprinsEngraissesAnneePassee
                newCot.AvecCieEquarrissage = ancCot.AvecCieEquarrissage
                newCot.AvecForfaitCie = ancCot.AvecForfaitCie
                newCot.EspeceRegroupement = ancCot.EspeceRegroupement
                If Not newCot.SaveToDatabase() Then Return False

                ' *** TRAITEMENT COMPLÉMENT DE COTISATION ***

                If Not db.ExecuteNonQuery(CommandType.Text, "UPDATE dbo.FAC_COMPL_COTISATION SET DtCreation='{0}' WHERE IdComplCotisation={1};".ToFormat(db.FormatSqlDate(ancCot.DateCreation), newCot.IdComplementCotisation)).Success Then Return False

                ' The old cotisation's livestock counts and both CIE flags are cleared and saved,
                ' so these figures now live only on the copy. NombreBovins and ModeNombreBovins
                ' are copied but not cleared.
                ancCot.UbeVache = 0
                ancCot.UbeAutreBovins = 0
                ancCot.AnneeRecensementOC = Nothing
                ancCot.OvinsLaitReproducteurs = 0
                ancCot.OvinsViandeReproducteurs = 0
                ancCot.OvinsLaitNesAnneePassee = 0
                ancCot.OvinsViandeNesAnneePassee = 0
                ancCot.OvinsEngraissesAnneePassee = 0
                ancCot.CaprinsLaitReproducteurs = 0
                ancCot.CaprinsViandeReproducteurs = 0
                ancCot.CaprinsLaitNesAnneePassee = 0
                ancCot.CaprinsViandeNesAnneePassee = 0
                ancCot.CaprinsEngraissesAnneePassee = 0
                ancCot.AvecCieEquarrissage = False
                ancCot.AvecForfaitCie = False
                If Not ancCot.SaveToDatabase() Then Return False

                ' Both invoices are regenerated from their cotisations. The old invoice's creation
                ' timestamp, with time, is then stamped on the new invoice.
                ancCot.RegenererFacture()
                Dim ancFact As Facture = ancCot.Facture
                newCot.RegenererFacture()
                Dim newFact As Facture = newCot.Facture
                If Not db.ExecuteNonQuery(CommandType.Text, "UPDATE dbo.FAC_FACTURE SET DtCreation='{0}' WHERE IdFacture={1};".ToFormat(db.FormatSqlDate(ancFact.DateCreationWithTime), newFact.IdFacture)).Success Then Return False

                ' An empty new invoice means the copy bills nothing. The copy is deleted and the
                ' loop moves on without link rows or request tracking, while the old cotisation
                ' stays cleared.
                If newFact.Articles.Count = 0 Then
                    newCot.Delete()
                    If Not newCot.SaveToDatabase() Then Return False
                    Continue For
                End If

                ' The creating user is copied by parameter, and a null user is stored as an empty
                ' string.
                If Not db.ExecuteNonQuery(CommandType.Text, "UPDATE dbo.FAC_FACTURE SET UserCreation=@UserCreation WHERE IdFacture=@IdFacture;", New SqlParameter("@UserCreation", If(ancFact.UserCreation, String.Empty)), New SqlParameter("@IdFacture", newFact.IdFacture)).Success Then Return False
                newFact.Reload()
                ' The old and new cotisation ids are inserted under the same group number, which
                ' links the pair.
                If Not db.ExecuteNonQuery(CommandType.Text, "INSERT INTO dbo.FAC_LIAISON_COTISATION (IdGroupe, CdCotisation) VALUES ({0}, {1});".ToFormat(numLiaison, ancCot.IdComplementCotisation)).Success Then Return False
                If Not db.ExecuteNonQuery(CommandType.Text, "INSERT INTO dbo.FAC_LIAISON_COTISATION (IdGroupe, CdCotisation) VALUES ({0}, {1});".ToFormat(numLiaison, newCot.IdComplementCotisation)).Success Then Return False

                ' Date.MinValue means the old invoice was never put into billing. Otherwise the
                ' new invoice is put into billing with the same billing and payment-limit dates,
                ' using the ParamCvo instance created once before the loop.
                If ancFact.DateMiseFacturation <> Date.MinValue Then
                    newFact.MettreFacturation(ancFact.DateMiseFacturation, ancFact.DateLimitePaiement, paramCvo)
                    If Not newFact.SaveToDatabase() Then Return False
                    newFact.Reload()
                End If

                ' The new invoice is attached to the old invoice's billing request, and that
                ' request code is remembered for recalculation after the loop.
                If ancFact.DemandeFacturation IsNot Nothing Then
                    If Not db.ExecuteNonQuery(CommandType.Text, "UPDATE dbo.FAC_FACTURE SET CdDemandeFact='{0}' WHERE IdFacture={1};".ToFormat(ancFact.CodeDemandeFacturation, newFact.IdFacture)).Success Then Return False
                    newFact.Reload()
                    If Not dems.Contains(ancFact.CodeDemandeFacturation) Then dems.Add(ancFact.CodeDemandeFacturation)
                End If

                ' The RDO key is taken from the first article of the old invoice, and every
                ' article of the new invoice gets that key with "_CVO" appended, so a key K
                ' becomes K_CVO. An old invoice with no articles or an empty key leaves the new
                ' articles unchanged.
                Dim ancCleRdo As String = If(ancFact.Articles.Count > 0, ancFact.Articles(0).BellemexCleRdo, Nothing)
                If Not String.IsNullOrEmpty(ancCleRdo) Then
                    Dim newCleRdo As String = ancCleRdo & "_CVO"
                    For Each art As Article In newFact.Articles
                        If Not db.ExecuteNonQuery(CommandType.Text, "UPDATE dbo.FAC_ARTICLE SET BellemexCleRdo=@CleRdo WHERE IdArticle=@IdArticle;", New SqlParameter("@CleRdo", newCleRdo), New SqlParameter("@IdArticle", art.IdArticle)).Success Then Return False
                    Next art
                End If

                ' The new invoice is cancelled with the same user and reason. The old invoice is
                ' briefly marked not cancelled while its cotisation is reloaded, recalculated and
                ' saved, then cancelled again. The user and reason were captured first so they can
                ' be restored.
                If ancFact.Annule Then
                    Dim utilAnnul As String = ancFact.UserAnnulation
                    Dim motifAnnul As String = ancFact.MotifAnnulation

                    newFact.Annule = True
                    newFact.UserAnnulation = utilAnnul
                    newFact.MotifAnnulation = motifAnnul
                    If Not newFact.SaveToDatabase Then Return False
                    newCot.Reload()
                    ancFact.Annule = False
                    If Not ancFact.SaveToDatabase() Then Return False
                    ancCot.Reload()
                    ancCot.RecalculTotaux()
                    If Not ancCot.SaveToDatabase() Then Return False
                    ancFact.Annule = True
                    ancFact.UserAnnulation = utilAnnul
                    ancFact.MotifAnnulation = motifAnnul
                    If Not ancFact.SaveToDatabase() Then Return False
                End If

                ' Both cotisations are recalculated and regenerated a last time, after all the
                ' invoice changes above, and then saved.
                ancCot.RecalculTotaux()
                ancCot.RegenererFacture()
                If Not ancCot.SaveToDatabase() Then Return False

                newCot.RecalculTotaux()
                newCot.RegenererFacture()
                If Not newCot.SaveToDatabase() Then Return False
            Next ancCot

            ' *** ACTUALISATION DES DEMANDES ***

            numTrt = 0
            ' Each distinct request is recalculated once after all cotisations. For example, 40
            ' cotisations spread over 3 requests give 3 recalculations.
            Me.ProgressBarInitialize(dems.Count)
            For Each idDem As Integer In dems
                numTrt += 1
                Me.ProgressBarSetValue(numTrt)
                Me.StatusSetInfo(FormIcons.Processing, "{0} - Actualisation de la demande de facturation n°{1}", typeCot.Libelle, idDem)
                Dim dem As DemandeFacturation = DemandeFacturation.Load(idDem)
                dem.RecalculateBilan()
                If Not dem.SaveToDatabase() Then Return False
            Next idDem

            Me.ProgressBarReset()
            Me.StatusSetInfo(FormIcons.Processing, "{0} - Finalisation", typeCot.Libelle)

            ' The queued article deletions run last, in last-in-first-out order. Any failure
            ' returns False, and the caller rolls back.
            While stack.Count > 0
                Dim sql As String = stack.Pop()
                If Not db.ExecuteNonQuery(CommandType.Text, sql).Success Then Return False
            End While

            ' Both the original and the CIE type ids are recorded with the same timestamp, so the
            ' check at the start of this function skips either type on a later run.
            Const sqlDone As String = "INSERT INTO dbo.FAC_MAINTENANCE (TypeOperation, IdEntite, DtTermine) VALUES ('SPLIT_CIE', {0}, '{1}');"
            Dim dateDone As Date = Date.Now
            If Not db.ExecuteNonQuery(CommandType.Text, sqlDone.ToFormatInvariant(typeCot.IdTypeCotisation, db.FormatSqlDate(dateDone))).Success Then Return False
            If Not db.ExecuteNonQuery(CommandType.Text, sqlDone.ToFormatInvariant(typeCotCIE.IdTypeCotisation, db.FormatSqlDate(dateDone))).Success Then Return False

            ' Only the status line is cleared here, because the bar was already reset before
            ' finalisation.
            Me.StatusClearInfo()
            Return True
        End Function

#End Region

    End Class
End Namespace
