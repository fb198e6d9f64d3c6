' Splits one cotisation type in two, then pairs every existing cotisation of that type with a
' cotisation of a newly created type, copying data and invoice state across. The new type receives
' the given organisme, the prestation returned by Traitement26_GetPrestationCIE and copies of the
' articles whose decompte mode is CVO. Each original cotisation then has its livestock counts and
' CIE flags cleared, and both cotisations get invoices regenerated, linked by a shared group
' number and aligned on dates, billing, request and cancellation. After the loop, the affected
' billing requests are recalculated, the moved article rows are deleted and the operation is
' recorded. Two overrides set the status bar text when a query or data load begins.
Imports GallaTor.Data.SqlServer
Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports GallaTor.Printing
Imports GallaTor.UI.Core
Imports GallaTor.Winforms.Objets

Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Winforms.Krypton.Printing
Imports Lordaren.InterServices.Data
Imports Lordaren.InterServices.Objets

Imports Microsoft.Data.SqlClient

Namespace Forms.Maintenance

    Partial Public NotInheritable Class DiversTraitements
        Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

#Region " Installation des cotisations CIE dans les cotisations FAC "

        ''' <summary>
        ''' Returns False on a null argument or on the first failed save or SQL statement, and True
        ''' either when the type was already processed or when every step succeeded.
        ''' </summary>
        Private Function Traitement26_SplitCotisation(ByVal db As InterServicesDataWorker, ByVal org As Organisme, ByVal typeCot As TypeCotisation) As Boolean
            If (org Is Nothing) Then Return False
            If (typeCot Is Nothing) Then Return False
            ' A SPLIT_CIE row in FAC_MAINTENANCE marks the type as done. Returning True means the
            ' caller can go on to other types after the warning.
            If (db.GetDataTable(CommandType.Text, "SELECT DtTermine FROM dbo.FAC_MAINTENANCE WHERE ((TypeOperation='SPLIT_CIE') AND (IdEntite={0}))".ToFormatInvariant(typeCot.IdTypeCotisation)).Rows.Count > 0) Then
                UserMessage.MessageWarning("Type de cotisation déjà traité", "Le type de cotisation n°{0} a déjà été traité et sera ignoré lors de ce traitement.", typeCot.IdTypeCotisation)
                Return True
            End If
            ' Checked before any write, so a missing prestation stops the method with nothing
            ' changed.
            Dim prestCIE As Prestation = Traitement26_GetPrestationCIE(typeCot)
            If (prestCIE Is Nothing) Then
                UserMessage.MessageCritical("Prestation CIE non trouvée !", "La prestation CIE pour l'espèce '{0}' n'est pas définie.", typeCot.CodeEspece)
                Return False
            End If

            ' Holds DELETE scripts for the moved articles. They run only after every cotisation
            ' and request has been saved, in reverse order of pushing.
            Dim pendingDeletes As Stack(Of String) = New Stack(Of String)()
            ' Collects each billing request code once, so each request is recalculated a single
            ' time whatever its number of invoices.
            Dim listeDemandes As HashSet(Of Integer) = New HashSet(Of Integer)()
            Dim parametresCvo As ParamCvo = ParamCvo.NewInstance()

            ' Group numbers continue from the current maximum. With a maximum of 40 and three
            ' cotisations, the pairs get 41, 42 and 43. With an empty table, MAX returns NULL, the
            ' start stays 0 and the first group is 1.
            Dim IdGroupe As Integer = 0
            Dim obj As Object = db.ExecuteScalar(CommandType.Text, "SELECT MAX(IdGroupe) FROM dbo.FAC_LIAISON_COTISATION")
            If (obj IsNot DBNull.Value) Then IdGroupe = CType(obj, Integer)

            Me.StatusSetInfo(FormIcons.Processing, "{0} - Création de la nouvelle cotisation CIE", typeCot.Libelle)
            ' Campaign, species, selection and related settings come from the original type, but
            ' the organisme is the argument and the prestation is the one just found.
            Dim cotis As New TypeCotisation() With {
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
            ' Only CVO-mode articles are copied, as new objects without an id. Each original is
            ' queued for deletion by its own id.
            For Each ta As TypeCotisationArticle In typeCot.Articles
                If (ta.ModeDecompteEstCvo = True) Then
                    Dim ta2 As TypeCotisationArticle = New TypeCotisationArticle With {.ModeDecompte = ta.ModeDecompte,
                        .TarifArticle = ta.TarifArticle,
                        .QuantiteFixe = ta.QuantiteFixe,
                        .Facultatif = ta.Facultatif,
                        .FacultatifActiveDefaut = ta.FacultatifActiveDefaut}
                    cotis.Articles.Add(ta2)
                    pendingDeletes.Push("DELETE FROM dbo.FAC_TYPE_COTIS_ARTICLES WHERE IdTypeCotisationArticle={0};".ToFormatInvariant(ta.IdTypeCotisationArticle))
                End If
            Next
            ' The new type is saved before the loop because each new cotisation is built from it
            ' and its id is recorded at the end.
            If Not cotis.SaveToDatabase Then Return False

            Me.StatusSetInfo(FormIcons.Import, "{0} - Chargement des cotisations", typeCot.Libelle)
            ' Loads the cotisations of the original type, not the new one.
            Dim cotisColl As CotisationCollection = CotisationCollection.Load(typeCot, False)
            Me.ProgressBarInitialize(cotisColl.Count)
            Dim n As Integer = 0
            Dim s1 As String
            Dim dt As DateTime
            For Each cotisCIE As Cotisation In cotisColl
                n += 1
                ' Incremented before the empty-invoice check, so a skipped pair still uses up a
                ' group number and leaves a gap.
                IdGroupe += 1
                Me.ProgressBarSetValue(n)
                Me.StatusSetInfo(FormIcons.Processing, "{0} - Traitement de la cotisation n°{1}", typeCot.Libelle, cotisCIE.IdComplementCotisation)

                '
                ' Création de la nouvelle cotisation FAC (récupérée des CIE)
                '
                Dim cotisFAC As Cotisation = New Cotisation(cotis) With {
                    .DateValeur = cotisCIE.DateValeur,
                    .TypeFacture = cotisCIE.TypeFacture
                }
                ' Copies identification, livestock counts and CIE flags from the original, so the
                ' new cotisation starts with the full data before the original is cleared.
                cotisFAC.ModeNombreBovins = cotisCIE.ModeNombreBovins
                cotisFAC.CodeOrganismePrestation = cotisCIE.CodeOrganismePrestation
                cotisFAC.NumeroTiers = cotisCIE.NumeroTiers
                cotisFAC.Annee = cotisCIE.Annee
                cotisFAC.Organisme = cotisCIE.Organisme
                cotisFAC.Commentaire = cotisCIE.Commentaire
                cotisFAC.Categorie = cotisCIE.Categorie
                cotisFAC.AdherantNotificationElectronique = cotisCIE.AdherantNotificationElectronique
                cotisFAC.SecteurCL = cotisCIE.SecteurCL
                cotisFAC.NombreBovins = cotisCIE.NombreBovins
                cotisFAC.UbeVache = cotisCIE.UbeVache
                cotisFAC.UbeAutreBovins = cotisCIE.UbeAutreBovins
                cotisFAC.AnneeRecensementOC = cotisCIE.AnneeRecensementOC
                cotisFAC.OvinsLaitReproducteurs = cotisCIE.OvinsLaitReproducteurs
                cotisFAC.OvinsViandeReproducteurs = cotisCIE.OvinsViandeReproducteurs
                cotisFAC.OvinsLaitNesAnneePassee = cotisCIE.OvinsLaitNesAnneePassee
                cotisFAC.OvinsViandeNesAnneePassee = cotisCIE.OvinsViandeNesAnneePassee
                cotisFAC.OvinsEngraissesAnneePassee = cotisCIE.OvinsEngraissesAnneePassee
                cotisFAC.CaprinsLaitReproducteurs = cotisCIE.CaprinsLaitReproducteurs
                cotisFAC.CaprinsViandeReproducteurs = cotisCIE.CaprinsViandeReproducteurs
                cotisFAC.CaprinsLaitNesAnneePassee = cotisCIE.CaprinsLaitNesAnneePassee
                cotisFAC.CaprinsViandeNesAnneePassee = cotisCIE.CaprinsViandeNesAnneePassee
                cotisFAC.CaprinsEngraissesAnneePassee = cotisCIE.CaprinsEngraissesAnneePassee
                cotisFAC.AvecCieEquarrissage = cotisCIE.AvecCieEquarrissage
                cotisFAC.AvecForfaitCie = cotisCIE.AvecForfaitCie
                cotisFAC.EspeceRegroupement = cotisCIE.EspeceRegroupement
                ' The save assigns IdComplementCotisation, which the following UPDATE needs to
                ' copy the original creation date.
                If Not cotisFAC.SaveToDatabase Then Return False
                If Not db.ExecuteNonQuery(CommandType.Text, "UPDATE dbo.FAC_COMPL_COTISATION SET DtCreation='{0}' WHERE IdComplCotisation={1};".ToFormat(db.FormatSqlDate(cotisCIE.DateCreation), cotisFAC.IdComplementCotisation)).Success Then Return False

                '
                ' Maj des informations désormais uniquement à la CIE
                '
                cotisCIE.UbeVache = 0
                cotisCIE.UbeAutreBovins = 0
                cotisCIE.AnneeRecensementOC = Nothing
                cotisCIE.OvinsLaitReproducteurs = 0
                cotisCIE.OvinsViandeReproducteurs = 0
                cotisCIE.OvinsLaitNesAnneePassee = 0
                cotisCIE.OvinsViandeNesAnneePassee = 0
                cotisCIE.OvinsEngraissesAnneePassee = 0
                cotisCIE.CaprinsLaitReproducteurs = 0
                cotisCIE.CaprinsViandeReproducteurs = 0
                cotisCIE.CaprinsLaitNesAnneePassee = 0
                cotisCIE.CaprinsViandeNesAnneePassee = 0
                cotisCIE.CaprinsEngraissesAnneePassee = 0
                cotisCIE.AvecCieEquarrissage = False
                cotisCIE.AvecForfaitCie = False
                ' Saves the original with its counts and CIE flags cleared. Both invoices are then
                ' regenerated, so they reflect the split data.
                If Not cotisCIE.SaveToDatabase Then Return False
                cotisCIE.RegenererFacture
                Dim factureCIE As Facture = cotisCIE.Facture
                cotisFAC.RegenererFacture
                Dim factureFAC As Facture = cotisFAC.Facture
                ' Gives the new invoice the original invoice's creation date including time.
                If Not db.ExecuteNonQuery(CommandType.Text, "UPDATE dbo.FAC_FACTURE SET DtCreation='{0}' WHERE IdFacture={1};".ToFormat(db.FormatSqlDate(factureCIE.DateCreationWithTime), factureFAC.IdFacture)).Success Then Return False
                ' A new invoice without articles means nothing moved. The new cotisation is
                ' deleted, and no link, billing or cancellation is applied to it.
                If (factureFAC.Articles.Count = 0) Then
                    cotisFAC.Delete()
                    If Not cotisFAC.SaveToDatabase Then Return False
                    Continue For
                End If
                ' Copies the creation user as a parameter. A null user is stored as an empty
                ' string.
                If Not db.ExecuteNonQuery(CommandType.Text, "UPDATE dbo.FAC_FACTURE SET UserCreation=@UserCreation WHERE IdFacture={0};".ToFormat(factureFAC.IdFacture), New SqlParameter() {New SqlParameter("@UserCreation", If(factureCIE.UserCreation, String.Empty))}).Success Then Return False
                ' Reloads so the object sees the columns just written by raw SQL.
                factureFAC.Reload

                ' Ajout de liaisons entre les cotisations
                If Not db.ExecuteNonQuery(CommandType.Text, "INSERT INTO dbo.FAC_LIAISON_COTISATION (IdGroupe, CdCotisation) VALUES ({0}, {1});".ToFormat(IdGroupe, cotisCIE.IdComplementCotisation)).Success Then Return False
                ' Both rows carry the same IdGroupe, which is what ties the original and the new
                ' cotisation together.
                If Not db.ExecuteNonQuery(CommandType.Text, "INSERT INTO dbo.FAC_LIAISON_COTISATION (IdGroupe, CdCotisation) VALUES ({0}, {1});".ToFormat(IdGroupe, cotisFAC.IdComplementCotisation)).Success Then Return False

                ' Mise en facturation de la facture
                If (factureCIE.DateMiseFacturation <> DateTime.MinValue) Then
                    ' Runs only for an original invoice already put into billing, using its
                    ' billing date, payment deadline and the CVO parameters loaded once before the
                    ' loop.
                    factureFAC.MettreFacturation(factureCIE.DateMiseFacturation, factureCIE.DateLimitePaiement, parametresCvo)
                    If Not factureFAC.SaveToDatabase Then Return False
                    factureFAC.Reload
                End If
                If (factureCIE.DemandeFacturation IsNot Nothing) Then

                    ' Ajout du code de la demande de facturation à la facture FAC
                    If Not db.ExecuteNonQuery(CommandType.Text, "UPDATE dbo.FAC_FACTURE SET CdDemandeFact='{0}' WHERE IdFacture={1};".ToFormat(factureCIE.CodeDemandeFacturation, factureFAC.IdFacture)).Success Then Return False
                    factureFAC.Reload

                    ' Ajout du code de la demande de facturation à la liste des demandes à reclaculer
                    If Not listeDemandes.Contains(factureCIE.CodeDemandeFacturation) Then listeDemandes.Add(factureCIE.CodeDemandeFacturation)

                End If

                ' Ajout du cleRDO pour les factures FAC de CVO
                Dim cleRDO As String = If(factureCIE.Articles.Count > 0, factureCIE.Articles(0).BellemexCleRdo, Nothing)
                ' This reads the first article of the CIE invoice, so a CIE invoice with no
                ' articles gives no key. A key "ABC" becomes "ABC_CVO" on every FAC article.
                If Not String.IsNullOrEmpty(cleRDO) Then
                    Dim cleRDO_CVO As String = cleRDO & "_CVO"
                    ' Tags every article of the new invoice, not only the first, with the same
                    ' suffixed key.
                    For Each a As Article In factureFAC.Articles
                        If Not db.ExecuteNonQuery(CommandType.Text, "UPDATE dbo.FAC_ARTICLE SET BellemexCleRdo=@CleRdo WHERE IdArticle={0};".ToFormat(a.IdArticle), New SqlParameter() {New SqlParameter("@CleRdo", cleRDO_CVO)}).Success Then Return False
                    Next
                End If

                ' Gestion de l'annulation des factures et cotisations
                If (factureCIE.Annule = True) Then
                    ' The user and reason are kept in locals so they can be restored after the
                    ' original invoice is temporarily uncancelled.
                    Dim userAnnulation As String = factureCIE.UserAnnulation
                    Dim motifAnnulation As String = factureCIE.MotifAnnulation
                    ' The new invoice is cancelled with the same user and reason as the original.
                    factureFAC.Annule = True
                    factureFAC.UserAnnulation = userAnnulation
                    factureFAC.MotifAnnulation = motifAnnulation
                    If Not factureFAC.SaveToDatabase Then Return False
                    cotisFAC.Reload
                    ' The original is uncancelled, and its cotisation is reloaded and its totals
                    ' recalculated and saved. It is then cancelled again with the saved user and
                    ' reason.
                    factureCIE.Annule = False
                    If Not factureCIE.SaveToDatabase Then Return False
                    cotisCIE.Reload
                    cotisCIE.RecalculTotaux
                    If Not cotisCIE.SaveToDatabase Then Return False
                    factureCIE.Annule = True
                    factureCIE.UserAnnulation = userAnnulation
                    factureCIE.MotifAnnulation = motifAnnulation
                    If Not factureCIE.SaveToDatabase Then Return False
                End If

                ' Recalcul des totaux si des articles ont été supprimés
                cotisCIE.RecalculTotaux
                ' Final pass for both cotisations after all the direct SQL changes, so totals and
                ' invoices match the stored articles.
                cotisCIE.RegenererFacture
                If Not cotisCIE.SaveToDatabase Then Return False
                cotisFAC.RecalculTotaux
                cotisFAC.RegenererFacture
                If Not cotisFAC.SaveToDatabase Then Return False

            Next

            ' Recalcul des demandes de facturation
            n = 0
            ' Recalculation runs only after the loop, so each request's balance includes every new
            ' invoice attached to it.
            Me.ProgressBarInitialize(listeDemandes.Count)
            For Each idDemande As Integer In listeDemandes
                n += 1
                Me.ProgressBarSetValue(n)
                Me.StatusSetInfo(FormIcons.Processing, "{0} - Actualisation de la demande de facturation n°{1}", typeCot.Libelle, idDemande)
                ' Each request is reloaded from the database before RecalculateBilan, which brings
                ' in the new CdDemandeFact links.
                Dim d As DemandeFacturation = DemandeFacturation.Load(idDemande)
                d.RecalculateBilan
                If Not d.SaveToDatabase Then Return False
            Next

            Me.ProgressBarReset()
            Me.StatusSetInfo(FormIcons.Processing, "{0} - Finalisation", typeCot.Libelle)
            ' Pop returns scripts in reverse order of pushing. Any failure stops the method, and
            ' the scripts not yet run stay undeleted.
            Do While pendingDeletes.Count > 0
                Dim script As String = pendingDeletes.Pop()
                If Not db.ExecuteNonQuery(CommandType.Text, script).Success Then Return False
            Loop

            ' Archivage de l'opération
            s1 = "INSERT INTO dbo.FAC_MAINTENANCE (TypeOperation, IdEntite, DtTermine) VALUES ('SPLIT_CIE', {0}, '{1}');"
            ' One timestamp is used for both records. Recording the new type's id too means a
            ' later run on that type is skipped by the check at the start.
            dt = DateTime.Now
            If Not db.ExecuteNonQuery(CommandType.Text, s1.ToFormatInvariant(typeCot.IdTypeCotisation, db.FormatSqlDate(dt))).Success Then Return False
            If Not db.ExecuteNonQuery(CommandType.Text, s1.ToFormatInvariant(cotis.IdTypeCotisation, db.FormatSqlDate(dt))).Success Then Return False

            ' The status is cleared only on success. Every early False return leaves the last
            ' status and progress visible.
            Me.StatusClearInfo
            Return True
        End Function

#End Region

#Region " DatabaseLoadData "

        ''' <summary>
        ''' Calls the base handler first, then shows a search message in the status bar.
        ''' </summary>
        Protected Overrides Sub BeginExecQueryAction(ByVal e As GallaTor.Data.BeginExecQueryEventArgs)
            MyBase.BeginExecQueryAction(e)
            Me.StatusSetInfo(FormIcons.Loupe, "Recherche des éléments ...")
        End Sub

        ''' <summary>
        ''' Calls the base handler first, then shows a loading message in the status bar.
        ''' </summary>
        Protected Overrides Sub BeginLoadDataAction(ByVal e As GallaTor.Data.BeginLoadDataEventArgs)
            MyBase.BeginLoadDataAction(e)
            Me.StatusSetInfo(FormIcons.Import, "Chargement des éléments ...")
        End Sub


#End Region

    End Class

End Namespace
