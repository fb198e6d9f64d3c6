' Runs one-off maintenance jobs on invoices and cotisations, reporting progress through the form's
' status bar, progress bar and message boxes. One job reloads every invoice of one type,
' recalculates its totals and saves those that change. The other jobs split a species' cotisation
' type into the original type and a new CIE type. An entry routine opens one database transaction
' and calls the split routine per species. The split routine moves CVO articles and CIE quantities
' onto a twin cotisation for each original, links each pair in FAC_LIAISON_COTISATION and writes
' FAC_MAINTENANCE markers, and the entry routine then commits or rolls back everything at once.
Option Explicit On
Option Strict On
Option Infer Off

Imports GallaTor.Extensions
Imports Microsoft.Data.SqlClient

Imports InterServices = Lordaren.InterServices.Data
Imports Objets = Lordaren.Facturation.Objets
Imports Printing = Lordaren.Facturation.Printing.Cerfa
Imports References = GallaTor.Objets.References
Imports UI = GallaTor.UI.Core

Namespace Forms.Maintenance
    Partial Public NotInheritable Class DiversTraitements
        Inherits GallaTor.Winforms.Krypton.Forms.BaseForm


#Region "Facture - Traitement du recalcul du total"

        ''' <summary>
        ''' Reloads every invoice id returned by sqlFactures, recalculates its totals and saves only
        ''' the invoices that both validate and changed. No transaction is opened here, so invoices
        ''' saved before a failed save stay saved when the loop jumps to Errorend.
        ''' </summary>
        Private Sub Traitement23()
            Const msg As String = "Voulez-vous recalculer le statut de toutes les factures de type 'Bellemex' ?"
            Const sqlFactures As String = "SELECT IdFacture FROM dbo.FAC_FACTURE WHERE TypeFacture='O';"

            Dim db As Lordaren.InterServices.Data.InterServicesDataWorker = Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance()

            Dim dt As DataTable = Nothing
            Dim r As GallaTor.UI.Core.UserMessageResponse
            Dim countTotal As Integer = 0
            Dim countProcessed As Integer = 0
            Dim countUpdated As Integer = 0

            r = GallaTor.UI.Core.UserMessage.MessageQuestion(GallaTor.UI.Core.MessageQuestionType.YesNo, "QUESTION", msg)
            If r = GallaTor.UI.Core.UserMessageResponse.Yes Then

                ' The query returns only ids; the loop loads each full invoice from its id.
                dt = db.GetDataTable(AddressOf Me.HandleBaseFormEvents, CommandType.Text, sqlFactures)
                countTotal = dt.Rows.Count
                countUpdated = 0

                countProcessed = 0
                ' The progress bar maximum is the row count and countProcessed drives it, so 250
                ' rows give values 1 to 250.
                Me.ProgressBarInitialize(countTotal)

                For Each rw As DataRow In dt.Rows

                    countProcessed += 1
                    Dim idFacture As Integer = CInt(rw("IdFacture"))
                    Dim o As Objets.Facture = Objets.Facture.Load(idFacture)

                    Me.StatusSetInfo(GallaTor.UI.Core.FormIcons.Processing, "Traitement de la facture {0}", idFacture)
                    Me.ProgressBarSetValue(countProcessed)

                    o.RecalculTotaux()
                    ' VB's And does not short-circuit, so Validate runs even for unchanged
                    ' invoices. countUpdated counts only the saves, so a result of 12 out of 250
                    ' means 238 invoices were either invalid or unchanged.
                    If o.Validate() And o.IsDirty Then
                        If Not o.SaveToDatabase Then
                            ' The first failed save leaves the loop at once, skips the success
                            ' message and leaves the remaining invoices unprocessed.
                            GoTo Errorend
                        End If
                        countUpdated += 1
                    End If
                Next

                Me.StatusClearInfo()
                Me.ProgressBarReset()
                GallaTor.UI.Core.UserMessage.MessageInformation("Fin de traitement",
                                                          "Le traitement s'est terminée avec succès. L'opération a mis à jour :" & Environment.NewLine & "-> {0} factures sur {1}.",
                                                          countUpdated, countTotal)
                ' Exit Sub keeps the success path from falling into the Errorend label, which only
                ' the GoTo reaches.
                Exit Sub
Errorend:
                Me.StatusClearInfo()
                Me.ProgressBarReset()
                GallaTor.UI.Core.UserMessage.MessageCritical("Fin de traitement", "Une erreur s'est produite dans le traitement.")

            End If
        End Sub

#End Region

#Region "Facture - SPLIT COTIS CIE : bovin (24)"

        ''' <summary>
        ''' Runs the CIE split for the bovine type and then the ovine/caprine type inside one
        ''' transaction on the same worker. The second split runs only if the first returned True,
        ''' and any False rolls both splits back.
        ''' </summary>
        Private Sub Traitement24()

            Using db As Lordaren.InterServices.Data.InterServicesDataWorker = Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance()
                Me.CursorSetHourglass()

                ' The organism found from this code supplies the id used to select each type, and
                ' it is also passed on as the organism of the new CIE type.
                Dim org As Lordaren.InterServices.Objets.Organisme = Lordaren.InterServices.Objets.Organisme.GetOrganisme("CAIAE")
                Dim idt As Guid = db.BeginTransaction()
                Dim s As Boolean

                ' The type is found by campaign year, species code, organism, department and
                ' cotisation code. The species code (BO or OC) is what
                ' Traitement24_GetPrestationCIE switches on.
                Dim typeCotBov As Objets.TypeCotisation = Objets.TypeCotisation.Load(New GallaTor.Objets.References.Annee(2024), "BO", org.IdOrganisme, CType(1042, GallaTor.Objets.References.Departement), "COBO")
                s = Traitement24_SplitCotisation(db, org, typeCotBov)
                If s Then
                    Dim typeCotOc As Objets.TypeCotisation = Objets.TypeCotisation.Load(New GallaTor.Objets.References.Annee(2024), "OC", org.IdOrganisme, CType(1042, GallaTor.Objets.References.Departement), "COOC")
                    s = Traitement24_SplitCotisation(db, org, typeCotOc)
                End If

                If s Then
                    db.CommitTransaction(idt)
                    ' The type cache is reset on both paths, so types are read from the database
                    ' again next time whether this run's work was committed or rolled back.
                    Objets.TypeCotisation.ResetDictionary()
                    Me.CursorSetDefaut()
                    GallaTor.UI.Core.UserMessage.MessageInformation("TRAITEMENT TERMINE AVEC SUCCES", "Le traitement s'est terminé avec succès.")
                Else
                    db.RollbackTransaction(idt)
                    Objets.TypeCotisation.ResetDictionary()
                    ' A failing split returns without clearing the status text or the progress bar
                    ' it set, so both are cleared here.
                    Me.StatusClearInfo()
                    Me.ProgressBarReset()
                    Me.CursorSetDefaut()
                    GallaTor.UI.Core.UserMessage.MessageCritical("TRAITEMENT TERMINE EN ERREUR", "Une erreur s'est produite pendant le traitement ce qui a entrainé l'annulation de ce traitement.")
                End If
            End Using

        End Sub

        ''' <summary>
        ''' Maps a type's species code to its CIE prestation for the same organism: BO gives CIE_BOV
        ''' and OC gives CIE_OC. Any other code shows an error and returns Nothing, after which the
        ''' split routine shows a second message and fails. The Prestation cache is reset first so
        ''' the lookup reads current data.
        ''' </summary>
        Private Function Traitement24_GetPrestationCIE(ByVal typeCot As Objets.TypeCotisation) As Objets.Prestation
            If typeCot Is Nothing Then Return Nothing
            Objets.Prestation.ResetDictionary()

            Dim codePrest As String

            Select Case typeCot.CodeEspece
                Case "BO"
                    codePrest = "CIE_BOV"
                    Return Objets.Prestation.GetPrestation(typeCot.Organisme, codePrest)

                Case "OC"
                    codePrest = "CIE_OC"
                    Return Objets.Prestation.GetPrestation(typeCot.Organisme, codePrest)

                Case Else
                    GallaTor.UI.Core.UserMessage.MessageCritical("Espèce non reconnue !", "L'espèce '{0}' n'est pas reconnue.", typeCot.CodeEspece)
                    Return Nothing
            End Select
        End Function

        ''' <summary>
        ''' Splits one cotisation type. It returns True when the split completes or was already
        ''' done, and False at the first failing step, leaving the rollback to the caller's
        ''' transaction. Null organism or type returns False before anything is written.
        ''' </summary>
        Private Function Traitement24_SplitCotisation(ByVal db As Lordaren.InterServices.Data.InterServicesDataWorker, ByVal org As Lordaren.InterServices.Objets.Organisme, ByVal typeCot As Objets.TypeCotisation) As Boolean

            If org Is Nothing Then Return False
            If typeCot Is Nothing Then Return False

            ' A SPLIT_CIE row in FAC_MAINTENANCE for this type id marks a completed split.
            ' Returning True lets the caller go on to the next species.
            Dim verifieTraitementDejaEffectue As Boolean = db.GetDataTable(CommandType.Text, "SELECT DtTermine FROM dbo.FAC_MAINTENANCE WHERE ((TypeOperation='SPLIT_CIE') AND (IdEntite={0}))".ToFormatInvariant(typeCot.IdTypeCotisation)).Rows.Count > 0
            If verifieTraitementDejaEffectue Then
                GallaTor.UI.Core.UserMessage.MessageWarning("Type de cotisation déjà traité", "Le type de cotisation n°{0} a déjà été traité et sera ignoré lors de ce traitement.", typeCot.IdTypeCotisation)
                Return True
            End If

            Dim prestCie As Objets.Prestation = Traitement24_GetPrestationCIE(typeCot)
            If prestCie Is Nothing Then
                GallaTor.UI.Core.UserMessage.MessageCritical("Prestation CIE non trouvée !", "La prestation CIE pour l'espèce '{0}' n'est pas définie.", typeCot.CodeEspece)
                Return False
            End If

            ' Deletes of the original CVO articles are collected here and run only after every
            ' cotisation and billing request is processed, so the original articles still exist
            ' while the original invoices are regenerated. Because this is a stack, the deletes
            ' run in reverse order of collection.
            Dim queueQuery As New Stack(Of String)

            ' Holds the distinct billing-request codes seen on original invoices; each request's
            ' bilan is recalculated once after the loop.
            Dim groupeCotisation As New HashSet(Of Integer)()

            ' One CVO parameter instance is shared by every MettreFacturation call below.
            Dim cvo As Objets.ParamCvo = Objets.ParamCvo.NewInstance()

            ' s1 starts at the highest existing group id, or at 0 when MAX returns NULL (read as
            ' DBNull). It is incremented before each cotisation, so with a current maximum of 40
            ' the first pair gets group 41 and the next pair 42.
            Dim s1 As Integer = 0
            Dim s2 As Object = db.ExecuteScalar(CommandType.Text, "SELECT MAX(IdGroupe) FROM dbo.FAC_LIAISON_COTISATION")
            If Not s2 Is DBNull.Value Then s1 = CInt(s2)

            Me.StatusSetInfo(GallaTor.UI.Core.FormIcons.Processing, "{0} - Création de la nouvelle cotisation CIE", typeCot.Libelle)
            ' The CIE type copies the original's campaign, species, selection settings and codes,
            ' but it takes the caller's organism and the CIE prestation; the " (CIE)" suffix tells
            ' the two types apart by label.
            Dim newTypeCot As New Objets.TypeCotisation With {
                .Campagne = typeCot.Campagne,
                .Espece = typeCot.Espece,
                .Organisme = org,
                .Prestation = prestCie,
                .Libelle = typeCot.Libelle & " (CIE)",
                .ModeSelection = typeCot.ModeSelection,
                .DepartementSelection = typeCot.DepartementSelection,
                .SousTypeCotisation = typeCot.SousTypeCotisation,
                .CodeOrganismePrestation = typeCot.CodeOrganismePrestation,
                .DateRechercheActifOC = typeCot.DateRechercheActifOC
                }

            ' Only articles whose counting mode is CVO are copied to the new type. Each copied
            ' original is queued for deletion rather than removed now.
            For Each tca As Objets.TypeCotisationArticle In typeCot.Articles
                If tca.ModeDecompteEstCvo Then
                    Dim newTypeCotArt As New Objets.TypeCotisationArticle With {
                    .ModeDecompte = tca.ModeDecompte,
                    .TarifArticle = tca.TarifArticle,
                    .QuantiteFixe = tca.QuantiteFixe,
                    .Facultatif = tca.Facultatif,
                    .FacultatifActiveDefaut = tca.FacultatifActiveDefaut
                    }
                    newTypeCot.Articles.Add(newTypeCotArt)
                    queueQuery.Push("DELETE FROM dbo.FAC_TYPE_COTIS_ARTICLES WHERE IdTypeCotisationArticle={0};".ToFormatInvariant(tca.IdTypeCotisationArticle))
                End If
            Next

            ' The new type is saved before any cotisation is created from it, and its id is also
            ' used by the final marker insert.
            If Not newTypeCot.SaveToDatabase Then Return False

            Me.StatusSetInfo(GallaTor.UI.Core.FormIcons.Import, "{0} - Chargement des cotisations", typeCot.Libelle)

            Dim cotisations As Objets.CotisationCollection = Objets.CotisationCollection.Load(typeCot, False)

            Me.ProgressBarInitialize(cotisations.Count)
            Dim s3 As Integer = 0

            For Each cot As Objets.Cotisation In cotisations

                s3 += 1
                ' The group id advances even when the twin invoice turns out empty and its
                ' cotisation is deleted, so group numbers can skip values.
                s1 += 1

                Me.ProgressBarSetValue(s3)
                Me.StatusSetInfo(GallaTor.UI.Core.FormIcons.Processing, "{0} - Traitement de la cotisation n°{1}", typeCot.Libelle, cot.IdComplementCotisation)

                ' The twin cotisation belongs to the new type and starts as a copy of the
                ' original's identity fields, counts and CIE flags.
                Dim newCot As New Objets.Cotisation(newTypeCot) With {
                    .DateValeur = cot.DateValeur,
                    .TypeFacture = cot.TypeFacture
                    }

                newCot.ModeNombreBovins = cot.ModeNombreBovins              'Nombre de bovins
                newCot.CodeOrganismePrestation = cot.CodeOrganismePrestation
                newCot.NumeroTiers = cot.NumeroTiers            'N° SIRET
                newCot.Annee = cot.Annee                  'Année
                newCot.Organisme = cot.Organisme
                newCot.Commentaire = cot.Commentaire
                newCot.Categorie = cot.Categorie                    'Catégorie
                newCot.AdherantNotificationElectronique = cot.AdherantNotificationElectronique      'Adhérant notification électronique
                newCot.SecteurCL = cot.SecteurCL                      'Secteur CL
                newCot.NombreBovins = cot.NombreBovins                     'Nombre de bovins
                newCot.UbeVache = cot.UbeVache                        'UBE vache
                newCot.UbeAutreBovins = cot.UbeAutreBovins                  'UBE autre bovins
                newCot.AnneeRecensementOC = cot.AnneeRecensementOC      'Année recensement
                newCot.OvinsLaitReproducteurs = cot.OvinsLaitReproducteurs           'OC - Ovins lait reproducteurs
                newCot.OvinsViandeReproducteurs = cot.OvinsViandeReproducteurs           'OC - Ovins viande reproducteurs
                newCot.OvinsLaitNesAnneePassee = cot.OvinsLaitNesAnneePassee            'OC - Ovins lait nés l'année passée
                newCot.OvinsViandeNesAnneePassee = cot.OvinsViandeNesAnneePassee          'OC - Ovins viande nés l'année passée
                newCot.OvinsEngraissesAnneePassee = cot.OvinsEngraissesAnneePassee           'OC - Ovins engraissés l'année passée
                newCot.CaprinsLaitReproducteurs = cot.CaprinsLaitReproducteurs           'OC - Caprins lait reproducteurs
                newCot.CaprinsViandeReproducteurs = cot.CaprinsViandeReproducteurs          'OC - Caprins viande reproducteurs
                newCot.CaprinsLaitNesAnneePassee = cot.CaprinsLaitNesAnneePassee           'OC - Caprins lait nés l'année passée
                newCot.CaprinsViandeNesAnneePassee = cot.CaprinsViandeNesAnneePassee         'OC - Caprins viande nés l'année passée
                newCot.CaprinsEngraissesAnneePassee = cot.CaprinsEngraissesAnneePassee          'OC - Caprins engraissés l'année passée
                newCot.AvecCieEquarrissage = cot.AvecCieEquarrissage         'Avec CIE EQ BO
                newCot.AvecForfaitCie = cot.AvecForfaitCie               'Avec forfait CIE
                newCot.EspeceRegroupement = cot.EspeceRegroupement           'Espèce traitée par un regroupement professionnel (DRPO)

                If Not newCot.SaveToDatabase Then Return False  'On force la sauvegarde pour avoir un n° de cotisation dans la base de données

                ' Backdates the twin's creation date to the original's, using the id that the save
                ' above just produced.
                If Not db.ExecuteNonQuery(CommandType.Text, "UPDATE dbo.FAC_COMPL_COTISATION SET DtCreation='{0}' WHERE IdComplCotisation={1};".ToFormat(db.FormatSqlDate(cot.DateCreation), newCot.IdComplementCotisation)).Success Then Return False

                ' These are the values just copied to the twin. Zeroing them, clearing the census
                ' year and dropping both CIE flags takes the CIE part out of the original before
                ' its invoice is regenerated.
                cot.UbeVache = 0
                cot.UbeAutreBovins = 0                           'On renseigne nombre UBE BO à 0 (CIE bovin)
                cot.AnneeRecensementOC = Nothing                        'On renseigne année OC à manquante (CIE ovin/caprin)
                cot.OvinsLaitReproducteurs = 0
                cot.OvinsViandeReproducteurs = 0
                cot.OvinsLaitNesAnneePassee = 0
                cot.OvinsViandeNesAnneePassee = 0
                cot.OvinsEngraissesAnneePassee = 0
                cot.CaprinsLaitReproducteurs = 0
                cot.CaprinsViandeReproducteurs = 0
                cot.CaprinsLaitNesAnneePassee = 0
                cot.CaprinsViandeNesAnneePassee = 0
                cot.CaprinsEngraissesAnneePassee = 0
                cot.AvecCieEquarrissage = False                         'On dégrange le CIE EQ BO
                cot.AvecForfaitCie = False                              'On dégrange le CIE COBOVI/OC sur COFI et COTCP

                If Not cot.SaveToDatabase Then Return False 'On force la sauvegarde de ces changements avant de regénérer

                ' Both invoices are regenerated from the saved cotisations, and the twin invoice's
                ' creation date, including time, is then set to the original invoice's.
                cot.RegenererFacture()
                Dim cotFact As Objets.Facture = cot.Facture

                newCot.RegenererFacture()
                Dim newCotFact As Objets.Facture = newCot.Facture

                If Not db.ExecuteNonQuery(CommandType.Text, "UPDATE dbo.FAC_FACTURE SET DtCreation='{0}' WHERE IdFacture={1};".ToFormat(db.FormatSqlDate(cotFact.DateCreationWithTime), newCotFact.IdFacture)).Success Then Return False

                ' When regeneration gives the twin invoice no article, the twin cotisation is
                ' deleted, and no group link, billing, key or cancellation handling happens for
                ' this pair.
                If newCotFact.Articles.Count = 0 Then

                    'nouvelle facture sans ligne de facture => on supprime la cotisation correspondante

                    newCot.Delete()
                    If Not newCot.SaveToDatabase Then Return False

                Else

                    'nouvelle facture standard

                    If Not db.ExecuteNonQuery(CommandType.Text, "UPDATE dbo.FAC_FACTURE SET UserCreation=@UserCreation WHERE IdFacture={0};".ToFormat(newCotFact.IdFacture), New SqlParameter("@UserCreation", If(cotFact.UserCreation, String.Empty))).Success Then Return False

                    ' Reload picks up the creator just written in SQL, which is an empty string
                    ' when the original invoice has none.
                    newCotFact.Reload()

                    ' Both cotisations of the pair get the same group id, which is what links the
                    ' original to its twin.
                    If Not db.ExecuteNonQuery(CommandType.Text, "INSERT INTO dbo.FAC_LIAISON_COTISATION (IdGroupe, CdCotisation) VALUES ({0}, {1});".ToFormat(s1, cot.IdComplementCotisation)).Success Then Return False
                    If Not db.ExecuteNonQuery(CommandType.Text, "INSERT INTO dbo.FAC_LIAISON_COTISATION (IdGroupe, CdCotisation) VALUES ({0}, {1});".ToFormat(s1, newCot.IdComplementCotisation)).Success Then Return False

                    ' The twin is put into billing only if the original was, using the original's
                    ' billing date and payment-due date. The Return Nothing below is False in a
                    ' Boolean function, so the caller rolls back as for any other failure.
                    If Not cotFact.DateMiseFacturation = Nothing Then

                        newCotFact.MettreFacturation(cotFact.DateMiseFacturation, cotFact.DateLimitePaiement, cvo)
                        If Not newCotFact.SaveToDatabase Then Return Nothing
                        newCotFact.Reload()

                    End If

                    ' The twin joins the original's billing request through a direct write of its
                    ' code into CdDemandeFact. The code is kept so the request's bilan can be
                    ' recalculated once all pairs exist.
                    If cotFact.DemandeFacturation IsNot Nothing Then

                        'El coquillo ! 'El coquillo !
                        If Not db.ExecuteNonQuery(CommandType.Text, "UPDATE dbo.FAC_FACTURE SET CdDemandeFact='{0}' WHERE IdFacture={1};".ToFormat(cotFact.CodeDemandeFacturation, newCotFact.IdFacture)).Success Then Return False
                        newCotFact.Reload()

                        ' The Contains check is optional, because HashSet.Add already ignores
                        ' duplicates.
                        If Not groupeCotisation.Contains(cotFact.CodeDemandeFacturation) Then groupeCotisation.Add(cotFact.CodeDemandeFacturation)

                    End If

                    ' An original invoice with no article left gives no key. A
                    ' key K becomes K_CVO on every article of the new invoice.
                    Dim code As String = If(cotFact.Articles.Count > 0, cotFact.Articles(0).BellemexCleRdo, Nothing)
                    If Not String.IsNullOrEmpty(code) Then

                        code &= "_CVO"

                        For Each art As Objets.Article In newCotFact.Articles
                            If Not db.ExecuteNonQuery(CommandType.Text, "UPDATE dbo.FAC_ARTICLE SET BellemexCleRdo=@BellemexCleRdo WHERE IdArticle={0};".ToFormat(art.IdArticle), New SqlParameter("@BellemexCleRdo", code)).Success Then Return False
                        Next

                    End If

                    ' For a cancelled original, the twin is cancelled with the same user and
                    ' reason. The original is then briefly uncancelled so its totals can be
                    ' recalculated and saved, and afterwards cancelled again. Its user and reason
                    ' are read into ua and ma before it is touched.
                    If cotFact.Annule Then

                        'Facture initiale annulée

                        Dim ua As String = cotFact.UserAnnulation
                        Dim ma As String = cotFact.MotifAnnulation

                        newCotFact.Annule = True
                        newCotFact.UserAnnulation = ua
                        newCotFact.MotifAnnulation = ma
                        If Not newCotFact.SaveToDatabase Then Return False
                        newCot.Reload()

                        'Annulation de la facture CIE

                        cotFact.Annule = False
                        If Not cotFact.SaveToDatabase Then Return False
                        cot.Reload()

                        cot.RecalculTotaux()
                        If Not cot.SaveToDatabase Then Return False
                        'La régénération de la facture initiale (CIE) se fait dans la sauvegarde de la cotisation

                        cotFact.Annule = True
                        cotFact.UserAnnulation = ua
                        cotFact.MotifAnnulation = ma
                        If Not cotFact.SaveToDatabase Then Return False

                    End If

                    ' In a final pass, both cotisations recalculate, regenerate their invoices and
                    ' save. Each invoice then reflects the stripped or copied quantities,
                    ' including after any cancellation handling above.
                    cot.RecalculTotaux()
                    cot.RegenererFacture()
                    If Not cot.SaveToDatabase Then Return False

                    newCot.RecalculTotaux()
                    newCot.RegenererFacture()
                    If Not newCot.SaveToDatabase Then Return False

                End If

            Next

            s3 = 0
            Me.ProgressBarInitialize(groupeCotisation.Count)

            ' Each billing request that was touched is reloaded and its bilan recalculated, now
            ' that the twin invoices are attached to it.
            For Each codeDmd As Integer In groupeCotisation

                s3 += 1
                Me.ProgressBarSetValue(s3)
                Me.StatusSetInfo(GallaTor.UI.Core.FormIcons.Processing, "{0} - Actualisation de la demande de facturation n°{1}", typeCot.Libelle, codeDmd)

                Dim dmd As Objets.DemandeFacturation = Objets.DemandeFacturation.Load(codeDmd)
                dmd.RecalculateBilan()
                If Not dmd.SaveToDatabase Then Return False

            Next

            Me.ProgressBarReset()
            Me.StatusSetInfo(GallaTor.UI.Core.FormIcons.Processing, "{0} - Finalisation", typeCot.Libelle)

            ' The queued article deletes run last, newest first, and any failure aborts the split.
            Do While queueQuery.Count > 0
                Dim s As String = queueQuery.Pop()
                If Not db.ExecuteNonQuery(CommandType.Text, s).Success Then Return False
            Loop

            ' Both the original and the new type are marked with the same timestamp. The check at
            ' the start looks rows up by IdEntite, so a later run skips either marked type.
            Dim SqlInsert As String = "INSERT INTO dbo.FAC_MAINTENANCE (TypeOperation, IdEntite, DtTermine) VALUES ('SPLIT_CIE', {0}, '{1}');"
            Dim dt As Date = Date.Now

            If Not db.ExecuteNonQuery(CommandType.Text, SqlInsert.ToFormatInvariant(typeCot.IdTypeCotisation, db.FormatSqlDate(dt))).Success Then Return False
            If Not db.ExecuteNonQuery(CommandType.Text, SqlInsert.ToFormatInvariant(newTypeCot.IdTypeCotisation, db.FormatSqlDate(dt))).Success Then Return False

            Me.StatusClearInfo()

            Return True

        End Function

#End Region

#Region "Facture - SPLIT COTIS CIE : bovin (25)"

        ''' <summary>
        ''' Performs the same split as Traitement24, but asks about each species separately and
        ''' makes each one optional. A No skips that species. A failed split jumps to Errorend and
        ''' rolls back everything, including a bovine split already done. Answering No to both
        ''' commits an empty transaction and reports success.
        ''' </summary>
        Private Sub Traitement25()

            Using db As Lordaren.InterServices.Data.InterServicesDataWorker = Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance()
                Me.CursorSetHourglass()

                Dim org As Lordaren.InterServices.Objets.Organisme = Lordaren.InterServices.Objets.Organisme.GetOrganisme("CAIAE")
                Dim idt As Guid = db.BeginTransaction()
                Dim s1 As Boolean

                If GallaTor.UI.Core.UserMessage.MessageQuestion(GallaTor.UI.Core.MessageQuestionType.YesNo, "Cotisation bovine", "Voulez-vous traiter la cotisation bovine ?") = GallaTor.UI.Core.UserMessageResponse.Yes Then
                    ' The type is found by campaign year, species code, organism, department and
                    ' cotisation code, in the same way as in Traitement24.
                    Dim typeCotBov As Objets.TypeCotisation = Objets.TypeCotisation.Load(New GallaTor.Objets.References.Annee(2025), "BO", org.IdOrganisme, CType(1042, GallaTor.Objets.References.Departement), "COBO")
                    s1 = Traitement25_SplitCotisation(db, org, typeCotBov)
                    If Not s1 Then GoTo Errorend
                End If

                If GallaTor.UI.Core.UserMessage.MessageQuestion(GallaTor.UI.Core.MessageQuestionType.YesNo, "Cotisation ovine/caprine", "Voulez-vous traiter la cotisation ovine/caprine ?") = GallaTor.UI.Core.UserMessageResponse.Yes Then
                    Dim typeCotOc As Objets.TypeCotisation = Objets.TypeCotisation.Load(New GallaTor.Objets.References.Annee(2025), "OC", org.IdOrganisme, CType(1042, GallaTor.Objets.References.Departement), "COOC")
                    s1 = Traitement25_SplitCotisation(db, org, typeCotOc)
                    If Not s1 Then GoTo Errorend
                End If

                db.CommitTransaction(idt)
                Objets.TypeCotisation.ResetDictionary()
                Me.CursorSetDefaut()
                GallaTor.UI.Core.UserMessage.MessageInformation("TRAITEMENT TERMINE AVEC SUCCES", "Le traitement s'est terminé avec succès.")
                ' Exit Sub keeps the success path from falling into Errorend.
                Exit Sub
Errorend:
                db.RollbackTransaction(idt)
                Objets.TypeCotisation.ResetDictionary()
                ' These reset calls matter because a failing split returns without clearing the
                ' status text or the progress bar it set.
                Me.StatusClearInfo()
                Me.ProgressBarReset()
                Me.CursorSetDefaut()
                GallaTor.UI.Core.UserMessage.MessageCritical("TRAITEMENT TERMINE EN ERREUR", "Une erreur s'est produite pendant le traitement ce qui a entrainé l'annulation de ce traitement.")

            End Using

        End Sub

        ''' <summary>
        ''' Uses the same mapping as Traitement24_GetPrestationCIE: BO gives CIE_BOV, OC gives
        ''' CIE_OC, and any other code shows an error and returns Nothing. The Prestation cache is
        ''' reset before the lookup.
        ''' </summary>
        Private Function Traitement25_GetPrestationCIE(ByVal typeCot As Objets.TypeCotisation) As Objets.Prestation
            If typeCot Is Nothing Then Return Nothing
            Objets.Prestation.ResetDictionary()

            Dim codePrest As String

            Select Case typeCot.CodeEspece
                Case "BO"
                    codePrest = "CIE_BOV"
                    Return Objets.Prestation.GetPrestation(typeCot.Organisme, codePrest)

                Case "OC"
                    codePrest = "CIE_OC"
                    Return Objets.Prestation.GetPrestation(typeCot.Organisme, codePrest)

                Case Else
                    GallaTor.UI.Core.UserMessage.MessageCritical("Espèce non reconnue !", "L'espèce '{0}' n'est pas reconnue.", typeCot.CodeEspece)
                    Return Nothing
            End Select
        End Function

#End Region

    End Class

End Namespace
