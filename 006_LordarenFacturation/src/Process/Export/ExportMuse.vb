Imports System.IO
Imports System.IO.Compression

Imports GallaTor.Extensions
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Objets.FactureComparators
Imports Lordaren.InterServices.Objets
Imports Lordaren.Bellemex.Objets
Imports Lordaren.ComptaMuse.Objets
Imports Lordaren.Progs.Objets.Security
Imports Lordaren.Facturation.Editions.Etats

Namespace Process.Export

    ''' <summary>
    ''' All state is read-only and set once by one of the three constructors. Fields that the chosen
    ''' mode does not use stay Nothing, so each public method checks _Mode before it touches them.
    ''' </summary>
    Public NotInheritable Class ExportMuse
        Inherits BaseExportFacture

        ''' <summary>
        ''' No constructor sets NonDefini. The export methods test for it and throw, together with
        ''' any mode they do not handle.
        ''' </summary>
        Private Enum ModeExportMuse
            NonDefini
            DemandeFacturation
            Bordereau
            NettoyageTiersMuse
        End Enum

        ''' <summary>
        ''' Result holder shared by the tiers exports. Passed starts False, so every early "Return
        ''' result" in the export functions reports a failure. Only SetResultOK makes it True, and
        ''' nothing sets it back.
        ''' </summary>
        Private NotInheritable Class TiersResult
            Private _Result As Boolean = False
            Private _File As FileInfo
            ''' <summary>
            ''' Each instance gets its own collection. The AddTiersExterne overloads append to it,
            ''' and the caller finally passes it on as the list of tiers to warn about.
            ''' </summary>
            Private _TiersExternes As TiersExterneMuseCollection = TiersExterneMuseCollection.NewInstance

            Public ReadOnly Property Passed As Boolean
                Get
                    Return _Result
                End Get
            End Property

            Public ReadOnly Property TiersExternes As TiersExterneMuseCollection
                Get
                    Return _TiersExternes
                End Get
            End Property

            Public ReadOnly Property File As FileInfo
                Get
                    Return _File
                End Get
            End Property

            Public Sub SetResultOK()
                _Result = True
            End Sub

            ''' <summary>
            ''' Set only by InternalExporterInterfaceTiers, and only after the zip has been created.
            ''' The invoice export leaves it Nothing.
            ''' </summary>
            Public Sub SetFile(fichier As FileInfo)
                _File = fichier
            End Sub

            ''' <summary>
            ''' Copies only the external tiers of another result; its Passed flag and File are
            ''' ignored. A Nothing result adds nothing.
            ''' </summary>
            Public Sub AddTiersExterne(res As TiersResult)
                If res IsNot Nothing Then
                    For Each tiExt As TiersExterneMuse In res.TiersExternes
                        AddTiersExterne(tiExt)
                    Next
                End If
            End Sub

            ''' <summary>
            ''' Nothing is skipped, and duplicates are not filtered out, so the same external tiers
            ''' can appear twice when it occurs in both the sample and the remainder.
            ''' </summary>
            Public Sub AddTiersExterne(ti As TiersExterneMuse)
                If ti IsNot Nothing Then
                    Me.TiersExternes.Add(ti)
                End If
            End Sub
        End Class

#Region "Fields"

        Private ReadOnly _Mode As ModeExportMuse
        ''' <summary>
        ''' The invoices checked by ValiderTiers and VerifierAdressesAvecBellemex. This is Nothing
        ''' in NettoyageTiersMuse mode, so those two methods need one of the invoice-batch
        ''' constructors.
        ''' </summary>
        Private ReadOnly _Factures As FactureCollection
        Private ReadOnly _DemFact As DemandeFacturation
        Private ReadOnly _Bord As Bordereau
        Private ReadOnly _Compta As Comptabilite

#End Region

#Region "Constructors"

        ''' <summary>
        ''' Invoice-request mode: _Factures refers to the collection that demFact.Factures returns
        ''' at construction, and the other sources stay Nothing.
        ''' </summary>
        Public Sub New(demFact As DemandeFacturation)

            If demFact Is Nothing Then
                Throw New ArgumentNullException("demFact")
            End If

            _Factures = demFact.Factures
            _DemFact = demFact
            _Bord = Nothing
            _Compta = Nothing
            _Mode = ModeExportMuse.DemandeFacturation

        End Sub

        ''' <summary>
        ''' Bordereau mode: enables the invoice export and the payment (encaissement) export, both
        ''' reading the bordereau's invoices or payments.
        ''' </summary>
        Public Sub New(bord As Bordereau)

            If bord Is Nothing Then
                Throw New ArgumentNullException("bord")
            End If

            _Factures = bord.Factures
            _DemFact = Nothing
            _Bord = bord
            _Compta = Nothing
            _Mode = ModeExportMuse.Bordereau

        End Sub

        ''' <summary>
        ''' Tiers-cleanup mode: no invoices are kept, and only ExporterInterfaceTiers accepts this
        ''' mode.
        ''' </summary>
        Public Sub New(compta As Comptabilite)

            If compta Is Nothing Then
                Throw New ArgumentNullException("compta")
            End If

            _Factures = Nothing
            _DemFact = Nothing
            _Bord = Nothing
            _Compta = compta
            _Mode = ModeExportMuse.NettoyageTiersMuse

        End Sub

#End Region

#Region "Public functions"

        ''' <summary>
        ''' Checks every invoice of the batch. It shows one warning per failing invoice and a final
        ''' critical message with the failure count, and it returns True only when the count is
        ''' zero. The checks run in this order: Validate, the link to a Bellemex enterprise, the
        ''' enterprise's active status, the holder count for Cheptel tiers, and then, for type "P"
        ''' invoices after 2013, a Muse RIB with a SEPA mandate. The If/ElseIf chain and the
        ''' Continue For statements count each invoice at most once. For example, with four invoices
        ''' where one enterprise is inactive and another has no RIB, cpt is 2 and False is returned.
        ''' </summary>
        Public Function ValiderTiers() As Boolean
            ' An empty batch is reported as a failure; it does not count as a pass.
            If _Factures.Count = 0 Then
                GallaTor.UI.Core.UserMessage.MessageCritical("Erreur de validation des tiers", "Aucune facture n'est rattachée à cette demande.")
                Return False
            End If

            Dim msg As String
            Dim cpt As Integer

            For Each fact As Facture In _Factures
                If Not fact.Validate Then
                    msg = "La facture n°{0} n'est pas valide.".ToFormatInvariant(fact.IdFacture)
                    GallaTor.UI.Core.UserMessage.MessageWarning("Validation des tiers", msg)
                    cpt += 1
                Else
                    Dim enterpriseOct As EntrepriseBellemex = fact.Tiers.EntrepriseBellemex
                    ' Or evaluates both sides. The enterprise was already read above, so an empty
                    ' code or a missing enterprise both lead to the same rejection.
                    If String.IsNullOrEmpty(fact.Tiers.CodeBellemex) Or enterpriseOct Is Nothing Then
                        msg = "Le tiers <{0} - {1}> n'est pas rattaché à la Base BELLEMEX.".ToFormatInvariant(fact.Tiers.FormattedNumeroTiers, fact.Tiers.Denomination)
                        GallaTor.UI.Core.UserMessage.MessageWarning("Validation des tiers", msg)
                        cpt += 1
                    ElseIf Not enterpriseOct.EstActif Then
                        msg = "L'entreprise BELLEMEX <{2}> rattachée au tiers <{0} - {1}> possède un statut ""Inactif"" dans BELLEMEX.".ToFormatInvariant(fact.Tiers.FormattedNumeroTiers, fact.Tiers.Denomination, enterpriseOct.CodeBellemex)
                        GallaTor.UI.Core.UserMessage.MessageWarning("Validation des tiers", msg)
                        cpt += 1
                    Else
                        ' Only holders of type Cheptel get the occurrence check. Other tiers, and
                        ' Cheptel holders counted exactly once, go on to the direct-debit check
                        ' below.
                        If enterpriseOct.NumeroTiers.TypeTiers = TypeTiersEnum.Cheptel Then

                            ' A type P holder must appear exactly once in Bellemex. A count of 0 or
                            ' more than 1 rejects the invoice.
                            Select Case enterpriseOct.NombreOccurencesDetenteur
                                Case 0
                                    msg = "Un comptage incohérent a été détecté dans la base BELLEMEX pour le détenteur <{2}> rattaché au tiers <{0} - {1}>.".ToFormatInvariant(fact.Tiers.FormattedNumeroTiers, fact.Tiers.Denomination, enterpriseOct.NumeroDetenteur)
                                    GallaTor.UI.Core.UserMessage.MessageWarning("Validation des tiers", msg)
                                    cpt += 1
                                    Continue For
                                Case Is > 1
                                    msg = "Le détenteur <{2}> lié au tiers <{0} - {1}> est rattaché à plusieurs fiches de la base BELLEMEX.".ToFormatInvariant(fact.Tiers.FormattedNumeroTiers, fact.Tiers.Denomination, enterpriseOct.NumeroDetenteur)
                                    GallaTor.UI.Core.UserMessage.MessageWarning("Validation des tiers", msg)
                                    cpt += 1
                                    Continue For
                            End Select
                        End If

                        ' Direct-debit invoices ("P") of year 2014 or later need a SEPA-ready RIB;
                        ' an Annee of 2013 skips the block. This uses the invoice's own Annee,
                        ' while GetLigneArticle applies its 2014 rule to the batch's exercise.
                        If fact.TypeFacture = "P" And fact.Annee > 2013 Then
                            Dim ribLocal As RibMuse = Nothing
                            ' "N/A" is only what the message shows when the invoice has no
                            ' direct-debit adhesion to read an IBAN from.
                            Dim iban As String = "N/A"
                            If fact.AdhesionPrelevement IsNot Nothing Then
                                ribLocal = fact.AdhesionPrelevement.RibSepaMuse
                                iban = fact.AdhesionPrelevement.Iban
                            End If
                            If ribLocal Is Nothing Then
                                msg = "Aucun RIB actif de type ""PR"" n'a été trouvé dans la base MUSE pour le tiers <{0} - {1}> avec le code Tiers MUSE <M/{2}> et avec l'IBAN <{3}>.".ToFormatInvariant(fact.Tiers.FormattedNumeroTiers, fact.Tiers.Denomination, enterpriseOct.CodeBellemex, iban)
                                GallaTor.UI.Core.UserMessage.MessageWarning("Validation des tiers", msg)
                                cpt += 1
                                Continue For
                            End If
                            ' A RIB was found but has no SEPA mandate number, which the
                            ' 2014-onward invoice line cannot use.
                            If String.IsNullOrEmpty(ribLocal.NumeroMandatSepa) Then
                                msg = "Le RIB n°{4} de type ""PR"" trouvé dans la base MUSE pour le tiers <{0} - {1}> avec le code Tiers MUSE <M/{2}> et avec l'IBAN <{3}> n'est pas correctement initialisé pour le mode SEPA.".ToFormatInvariant(fact.Tiers.FormattedNumeroTiers, fact.Tiers.Denomination, enterpriseOct.CodeBellemex, iban, ribLocal.NumeroRib)
                                GallaTor.UI.Core.UserMessage.MessageWarning("Validation des tiers", msg)
                                cpt += 1
                                Continue For
                            End If
                        End If
                    End If
                End If
            Next

            ' cpt counts rejected invoices, not warnings. Each branch above raises it once before
            ' moving on to the next invoice.
            If cpt = 0 Then
                Return True
            Else
                msg = "La validation des tiers des factures de cette demande a échoué car, pour {0} facture(s), le tiers présente des anomalies empêchant l'intégration correcte des facture dans MUSE.".ToFormatInvariant(cpt)
                GallaTor.UI.Core.UserMessage.MessageCritical("Erreur de validation des tiers", msg)
                Return False
            End If

        End Function

        ''' <summary>
        ''' Returns the invoices whose billing address needs attention, each paired with its
        ''' Bellemex enterprise. An empty dictionary means that every valid invoice matched. Nothing
        ''' is returned only when the batch has no invoices, so callers must tell these two cases
        ''' apart.
        ''' </summary>
        Public Function VerifierAdressesAvecBellemex() As FactureEntrepriseBellemexDictionary
            Dim msg As String
            Dim cpt As Integer

            Dim result As New FactureEntrepriseBellemexDictionary

            If _Factures.Count = 0 Then
                GallaTor.UI.Core.UserMessage.MessageCritical("Erreur de vérification des adresses des tiers facturés", "Aucune facture n'est rattachée à cette demande.")
                Return Nothing
            End If

            Dim ent As EntrepriseBellemex
            For Each fact As Facture In _Factures
                If Not fact.Validate Then
                    msg = "La facture n°{0} n'est pas valide.".ToFormatInvariant(fact.IdFacture)
                    GallaTor.UI.Core.UserMessage.MessageWarning("Validation des adresses des tiers facturés", msg)
                    cpt += 1
                Else
                    ' The enterprise is loaded again for every invoice, so two invoices of the
                    ' same tiers each produce their own dictionary entry. The dictionary is keyed
                    ' by invoice.
                    ent = EntrepriseBellemex.LoadCodeBellemex(fact.Tiers.CodeBellemex)
                    If ent Is Nothing Then
                        ' An invoice whose Bellemex enterprise cannot be loaded is listed with a
                        ' Nothing value. An invoice whose billing address differs is listed with
                        ' the enterprise. Invalid invoices are only warned about and are not
                        ' listed.
                        result.Add(fact, Nothing)
                    Else
                        ' Only a mismatch adds an entry. Matching invoices are left out of the
                        ' result.
                        If Not fact.CompareAdresse(ent.AdresseFacturation) Then
                            result.Add(fact, ent)
                        End If
                    End If
                End If
            Next

            Return result
        End Function

        ''' <summary>
        ''' Checks each article tariff against Bellemex (existence and unit price at the invoice
        ''' value date) and against Muse. Every problem is reported, and then False is returned.
        ''' </summary>
        Private Shared Function ValiderProduits(factures As FactureCollection, exercice As GallaTor.Objets.References.Annee) As Boolean
            ' Exercises before 2014 skip the whole check and pass. This matches GetLigneArticle,
            ' which writes CodeCatRefComplet rather than IdentifiantTechnique for those years.
            If exercice < 2014 Then Return True

            ' Errors are keyed by tariff. An article whose CodeTarifArticle is already a key is
            ' not looked up again, so a tariff shared by many articles costs one lookup and one
            ' warning.
            Dim errors As New Dictionary(Of Integer, TarifArticle)

            For Each facture As Facture In factures
                For Each article As Article In facture.Articles
                    If Not errors.ContainsKey(article.CodeTarifArticle) Then
                        ' A missing tariff is stored as a Nothing value, which gives the generic
                        ' "no tariff" warning later. A tariff that only lacks its technical
                        ' identifier is stored without setting its Tag.
                        If article.TarifArticle Is Nothing OrElse String.IsNullOrEmpty(article.TarifArticle.IdentifiantTechnique) Then
                            errors.Add(article.CodeTarifArticle, article.TarifArticle)
                            Continue For
                        End If

                        Dim tarifFac As TarifArticle = article.TarifArticle
                        ' The Bellemex product is found through the technical identifier. This is
                        ' the same code that GetLigneArticle writes into the invoice line from
                        ' 2014 on.
                        Dim prod As Bellemex.Objets.Produit = Bellemex.Objets.Produit.LoadIdentifiantTechnique(tarifFac.IdentifiantTechnique)

                        If prod Is Nothing Then
                            tarifFac.Tag = TarifError.BellemexNotFound
                            errors.Add(tarifFac.IdTarifArticle, tarifFac)
                            Continue For
                        End If

                        ' The Bellemex price is taken at the invoice's value date, so one tariff
                        ' can pass for one invoice date and fail for another.
                        Dim tarifOct As TarifProduit = TarifProduit.Load(facture.DateValeur, prod)
                        If tarifOct Is Nothing Then
                            tarifFac.Tag = TarifError.BellemexNotFound
                            errors.Add(tarifFac.IdTarifArticle, tarifFac)
                            Continue For
                        Else
                            ' Both prices are rounded to 2 decimals before comparison. For
                            ' example, 10.004 and 10.001 both become 10.00 and match, while 10.00
                            ' against 10.50 is tagged BellemexDiff.
                            If tarifFac.MontantUnitHT.Arrondi(2) <> tarifOct.PrixUnitaireHT.Arrondi(2) Then
                                tarifFac.Tag = TarifError.BellemexDiff
                                errors.Add(tarifFac.IdTarifArticle, tarifFac)
                                Continue For
                            Else
                                ' The Muse product lookup uses the invoice's service accounting
                                ' and runs only after Bellemex has matched on both existence and
                                ' price.
                                If ProduitMuse.Load(facture.ComptabilitePrestation, tarifFac.IdentifiantTechnique) Is Nothing Then
                                    tarifFac.Tag = TarifError.MuseNotFound
                                    errors.Add(tarifFac.IdTarifArticle, tarifFac)
                                    Continue For
                                End If
                            End If
                        End If

                    End If
                Next
            Next

            If errors.Count = 0 Then
                Return True
            Else
                For Each tarifFac As TarifArticle In errors.Values
                    ' These Nothing entries come from articles without a tariff; they cannot show
                    ' a label or code.
                    If tarifFac Is Nothing Then
                        GallaTor.UI.Core.UserMessage.MessageWarning("Incohérence dans un tarif !", "Un article n'a aucun tarif rattaché.")
                        Continue For
                    End If
                    Dim msg As String
                    ' This loop tags only BellemexNotFound, BellemexDiff and MuseNotFound. A
                    ' tariff stored because it lacks an identifier is reported under whatever case
                    ' its existing Tag converts to.
                    Select Case CType(tarifFac.Tag, TarifError)
                        Case TarifError.BellemexNotFound
                            msg = "Pas de correspondance dans la base Bellemex."
                        Case TarifError.MuseNotFound
                            msg = "Pas de correspondance dans la base Muse."
                        Case TarifError.BellemexDiff
                            msg = "Tarif différent dans la base Bellemex."
                        Case TarifError.MuseDiff
                            msg = "Tarif différent dans la base Muse."
                        Case TarifError.NonDefini
                            msg = "Autre anomalie détectée."
                        Case TarifError.NoCodeExterne
                            msg = "Autre anomalie détectée."
                        Case Else
                            msg = "Autre anomalie détectée."
                    End Select
                    ' The label and technical identifier are passed as format arguments for the
                    ' {0} and {1} placeholders in the message.
                    GallaTor.UI.Core.UserMessage.MessageWarning("Incohérence dans un tarif !",
                                                                  "Le contrôle du tarif '{0}' (code '{1}') a généré l'anomalie suivante : " & System.Environment.NewLine & msg, tarifFac.Libelle, tarifFac.IdentifiantTechnique)
                Next

                GallaTor.UI.Core.UserMessage.MessageCritical("Export Muse impossible", "L'export Muse ne peut se faire correctement car un certain nombre d'incohérences ont été détectées sur les tarifs.")
            End If

            ' Reached only when at least one error was found and reported.
            Return False

        End Function

        ''' <summary>
        ''' Entry point for invoice batches. It checks the mode, runs ValiderProduits with the
        ''' batch's year, and then delegates to InternalExporterInterfaceFacture with the tiers file
        ''' enabled. It returns Nothing when validation or the export fails.
        ''' </summary>
        Public Function ExporterInterfaceFacture(sDestinationPath As String, nbEchantillon As Integer) As ExportFactureResult
            If _Mode = ModeExportMuse.NonDefini Then
                Throw New InvalidOperationException("L'export 'Interface Facture' ne peut se faire car le mode d'initialisation de la classe <ExportMuse> n'est pas défini !")
            End If
            ' The constructors already reject a Nothing request or bordereau. These checks throw
            ' if the mode and the stored object ever disagree.
            If _Mode = ModeExportMuse.DemandeFacturation And _DemFact Is Nothing Then
                Throw New InvalidOperationException("L'export 'Interface Facture' ne peut se faire car le mode d'initialisation de la classe <ExportMuse> est défini sur <DemandeFacturation> et l'objet à traiter n'est pas initialisé !")
            End If
            If _Mode = ModeExportMuse.Bordereau And _Bord Is Nothing Then
                Throw New InvalidOperationException("L'export 'Interface Facture' ne peut se faire car le mode d'initialisation de la classe <ExportMuse> est défini sur <Bordereau> et l'objet à traiter n'est pas initialisé !")
            End If

            ' Tiers-cleanup instances cannot export invoices; that mode reaches the throwing cases
            ' below.
            Select Case _Mode
                Case ModeExportMuse.DemandeFacturation
                    ' A request uses Annee as its exercise, while a bordereau uses AnneeCampagne.
                    If Not ValiderProduits(_DemFact.Factures, _DemFact.Annee) Then Return Nothing
                    Return InternalExporterInterfaceFacture(_DemFact, sDestinationPath, True, nbEchantillon)
                Case ModeExportMuse.Bordereau
                    If Not ValiderProduits(_Bord.Factures, _Bord.AnneeCampagne) Then Return Nothing
                    Return InternalExporterInterfaceFacture(_Bord, sDestinationPath, True, nbEchantillon)
                Case ModeExportMuse.NonDefini
                    Throw New InvalidOperationException("L'export 'Interface Facture' ne peut se faire car le mode d'initialisation <{0}> de la classe <ExportMuse> n'est pas géré !".ToFormatInvariant([Enum].GetName(GetType(ModeExportMuse), _Mode)))
                Case ModeExportMuse.NettoyageTiersMuse
                    Throw New InvalidOperationException("L'export 'Interface Facture' ne peut se faire car le mode d'initialisation <{0}> de la classe <ExportMuse> n'est pas géré !".ToFormatInvariant([Enum].GetName(GetType(ModeExportMuse), _Mode)))
                Case Else
                    Throw New InvalidOperationException("L'export 'Interface Facture' ne peut se faire car le mode d'initialisation <{0}> de la classe <ExportMuse> n'est pas géré !".ToFormatInvariant([Enum].GetName(GetType(ModeExportMuse), _Mode)))
            End Select

        End Function

        ''' <summary>
        ''' Runs tiers validation, then builds everything in a temporary folder: the tiers file or
        ''' files, the invoice file or files, the Excel list and the PDF reports. It zips whatever
        ''' files exist, and the fin block cleans up after both success and failure. An empty zip
        ''' name after the erreur label is what turns the result into Nothing. On success the result
        ''' carries the zip and the external tiers gathered from the tiers export.
        ''' </summary>
        Private Function InternalExporterInterfaceFacture(lotExport As IExportableFacturation, sDestinationPath As String, bAvecFichierTiers As Boolean, nbEchantillon As Integer) As ExportFactureResult

            ' Validates the invoices stored at construction, which for this class are the same
            ' request or bordereau that is passed in as lotExport.
            If Not ValiderTiers() Then Return Nothing

            Dim resTiers As New TiersResult

            ' Working folder under the destination. It is deleted recursively at the end, so
            ' anything already inside a folder of that name is removed too.
            Dim tempPath As String = String.Concat(sDestinationPath, "\temp_zip")
            Directory.CreateDirectory(tempPath)
            ' The sample folder name includes the sample size; for example, nbEchantillon = 10
            ' gives "10 premiers". The folders are created even when no sample is built. Nothing
            ' is written to "Nettoyage des tiers" here.
            Directory.CreateDirectory(String.Concat(tempPath, "\{0} premiers".ToFormatInvariant(nbEchantillon)))
            Directory.CreateDirectory(String.Concat(tempPath, "\reste"))
            Directory.CreateDirectory(String.Concat(tempPath, "\Nettoyage des tiers"))

            ' Every possible output is declared up front, so the zip and cleanup blocks can test
            ' Exists on each file whichever branches ran.
            Dim ficTiers As New FileInfo(String.Concat(tempPath, "\MS_TIERS.TXT"))
            Dim ficFactures As New FileInfo(String.Concat(tempPath, "\FACTU.TXT"))
            Dim ficTiersEchantillon As New FileInfo(String.Concat(tempPath, "\{0} premiers\MS_TIERS.TXT".ToFormatInvariant(nbEchantillon)))
            Dim ficFacturesEchantillon As New FileInfo(String.Concat(tempPath, "\{0} premiers\FACTU.TXT".ToFormatInvariant(nbEchantillon)))
            Dim ficChecklist As New FileInfo(String.Concat(tempPath, "\{0} premiers\Liste de vérification - Echantillon.pdf".ToFormatInvariant(nbEchantillon)))
            Dim ficTiersReste As New FileInfo(String.Concat(tempPath, "\reste\MS_TIERS.TXT"))
            Dim ficFacturesReste As New FileInfo(String.Concat(tempPath, "\reste\FACTU.TXT"))
            Dim ficFacturesListeXls As New FileInfo(String.Concat(tempPath, "\Liste factures {0}.xls".ToFormatInvariant(lotExport.LibelleCompletLot)))
            Dim ficFacturesListePdf As New FileInfo(String.Concat(tempPath, "\{0}.pdf".ToFormatInvariant(lotExport.LibelleCompletLot)))

            ' Must run before HasEchantillon, Echantillon and ResteEchantillon are read below, for
            ' the tiers files, the invoice files and the checklist.
            lotExport.BuildEchantillon(nbEchantillon)

            ' Always True when called from ExporterInterfaceFacture.
            If bAvecFichierTiers Then
                '' Extraction du fichier des tiers

                If lotExport.HasEchantillon Then

                    ' eraseRemiseClient is False, so each tiers line carries the invoice discount
                    ' rate rather than zero.
                    Dim resultTiersEchant As TiersResult = ExporterFichierTiers(ModeFichierTiersMuse.MuseClassique, lotExport.ComptabiliteLot, lotExport.Echantillon.FacturesLot, ficTiersEchantillon.FullName, False)
                    Dim resultTiersReste As TiersResult = ExporterFichierTiers(ModeFichierTiersMuse.MuseClassique, lotExport.ComptabiliteLot, lotExport.ResteEchantillon.FacturesLot, ficTiersReste.FullName, False)

                    ' Both files are written before the test, and Or evaluates both flags. If
                    ' either part failed, the code jumps to erreur, where the files already
                    ' written are deleted.
                    If Not resultTiersEchant.Passed Or Not resultTiersReste.Passed Then GoTo erreur
                    ' External tiers from both halves are merged, so the mail can list every tiers
                    ' that must be fetched into Muse before import.
                    resTiers.AddTiersExterne(resultTiersEchant)
                    resTiers.AddTiersExterne(resultTiersReste)
                    resTiers.SetResultOK()
                Else
                    Dim resultTiers As TiersResult = ExporterFichierTiers(ModeFichierTiersMuse.MuseClassique, lotExport.ComptabiliteLot, lotExport.FacturesLot, ficTiers.FullName, False)
                    If Not resultTiers.Passed Then GoTo erreur
                    resTiers.AddTiersExterne(resultTiers)
                    resTiers.SetResultOK()
                End If
            End If

            '' Extraction du fichier des factures
            If lotExport.HasEchantillon Then
                ' The sample and the remainder each use their own lot date and accounting year in
                ' their lines.
                If Not ExporterFichierFacture(lotExport.Echantillon.FacturesLot, lotExport.Echantillon.DateLotMuse, lotExport.Echantillon.AnneeComptable, ficFacturesEchantillon.FullName) Then GoTo erreur
                If Not ExporterFichierFacture(lotExport.ResteEchantillon.FacturesLot, lotExport.ResteEchantillon.DateLotMuse, lotExport.ResteEchantillon.AnneeComptable, ficFacturesReste.FullName) Then GoTo erreur
            Else
                ' With no sample, one invoice file at the root of the temporary folder holds the
                ' whole batch.
                If Not ExporterFichierFacture(lotExport.FacturesLot, lotExport.DateLotMuse, lotExport.AnneeComptable, ficFactures.FullName) Then GoTo erreur
            End If

            ' Default printer settings; only the printer name is passed on to the report classes
            ' that produce the PDFs.
            Dim printSettings As New System.Drawing.Printing.PrinterSettings

            ' The casts below rely on TypeBaseLot matching the actual class of lotExport; a
            ' mismatch would raise InvalidCastException.
            If lotExport.TypeBaseLot = TypeLotExportFacturation.DemandeFacturation Then

                Dim demFact As DemandeFacturation = CType(lotExport, DemandeFacturation)

                '' Création du fichier pour Excel
                Dim fDemListeExcel As New DemFactListeComptaVersXls(ficFacturesListeXls.FullName, demFact)
                ' The Excel list of the full request is created before the PDFs and zipped at the
                ' archive root.
                fDemListeExcel.CreateFile()

                '' Création du document PDF à archiver
                Using ld As New Lordaren.Facturation.Editions.Etats.ListeDemandeFacturation(demFact, printSettings.PrinterName, 1, "M", False)
                    ' The PDF of the full request is written to the archive-root file named after
                    ' the lot label.
                    ld.ImprimerPdf(ficFacturesListePdf.FullName)
                End Using

                '' liste de vérification pour le lot échantillon
                Dim demFactEchant As DemandeFacturation = CType(demFact.Echantillon, DemandeFacturation)
                ' The checklist PDF is built from the sample lot alone and goes into the sample
                ' folder of the archive.
                If lotExport.HasEchantillon Then
                    Using ld As New Lordaren.Facturation.Editions.Etats.ListeDemandeFacturation(demFactEchant, printSettings.PrinterName, 1, "M", False)
                        ld.ImprimerPdf(ficChecklist.FullName)
                    End Using
                End If

            Else
                Dim bord As Bordereau = CType(lotExport, Bordereau)

                '' Création du fichier pour Excel
                Dim bordListeExcel As New BordereauListeComptaVersXls(ficFacturesListeXls.FullName, bord)
                ' The Excel list of the full bordereau, placed at the archive root.
                bordListeExcel.CreateFile()

                '' Création du document PDF à archiver
                Using rpt As New Lordaren.Facturation.Editions.Etats.BordereauEtat(bord, printSettings.PrinterName, 1, "O", False)
                    ' The bordereau report PDF is produced with "O" where the request report above
                    ' uses "M".
                    rpt.ImprimerPdf(ficFacturesListePdf.FullName)
                End Using

                '' liste de vérification pour le lot échantillon
                Dim bordEchant As Bordereau = CType(bord.Echantillon, Bordereau)
                ' As for requests, the bordereau checklist is printed only when a sample exists.
                If lotExport.HasEchantillon Then
                    Using rpt As New Lordaren.Facturation.Editions.Etats.BordereauEtat(bordEchant, printSettings.PrinterName, 1, "O", False)
                        rpt.ImprimerPdf(ficChecklist.FullName)
                    End Using
                End If
            End If

            '' Création du zip
            Dim zipFilename As String = If(
                lotExport.TypeBaseLot = TypeLotExportFacturation.DemandeFacturation,
                If(
                    lotExport.TypeFactureLot = "F",
                    String.Concat(sDestinationPath, "\Edition de titres - ", lotExport.LibelleCompletLot, ".zip"),
                    String.Concat(sDestinationPath, "\Prelevement automatique - ", lotExport.LibelleCompletLot, ".zip")
                ),
                String.Concat(sDestinationPath, "\Bordereau {0} - {1}.zip".ToFormatInvariant(lotExport.LibelleTypeLot, lotExport.LibelleCompletLot))
            )
            ' The name depends on the lot type. A request of type "F" gives "Edition de titres -
            ' <label>.zip", any other request gives "Prelevement automatique - <label>.zip", and a
            ' bordereau gives "Bordereau <type> - <label>.zip". An older zip of that name is
            ' deleted first, because the Create mode of ZipFile.Open does not overwrite an
            ' existing file.
            If File.Exists(zipFilename) Then File.Delete(zipFilename)
            ' Only files that exist are added. The sample layout puts entries under "<n>
            ' premiers\" and "reste\", and the single layout puts them at the root. A tiers file
            ' can be missing when no tiers needed a line.
            Using archive As ZipArchive = ZipFile.Open(zipFilename, ZipArchiveMode.Create)
                If ficTiersEchantillon.Exists Then archive.CreateEntryFromFile(ficTiersEchantillon.FullName, "{0} premiers\{1}".ToFormatInvariant(nbEchantillon, ficTiersEchantillon.Name))
                If ficTiersReste.Exists Then archive.CreateEntryFromFile(ficTiersReste.FullName, "reste\{0}".ToFormatInvariant(ficTiersReste.Name))
                If ficTiers.Exists Then archive.CreateEntryFromFile(ficTiers.FullName, ficTiers.Name)

                If ficFacturesEchantillon.Exists Then archive.CreateEntryFromFile(ficFacturesEchantillon.FullName, "{0} premiers\{1}".ToFormatInvariant(nbEchantillon, ficFacturesEchantillon.Name))
                If ficFacturesReste.Exists Then archive.CreateEntryFromFile(ficFacturesReste.FullName, "reste\{0}".ToFormatInvariant(ficFacturesReste.Name))
                If ficChecklist.Exists Then archive.CreateEntryFromFile(ficChecklist.FullName, "{0} premiers\{1}".ToFormatInvariant(nbEchantillon, ficChecklist.Name))
                If ficFactures.Exists Then archive.CreateEntryFromFile(ficFactures.FullName, ficFactures.Name)

                If ficFacturesListeXls.Exists Then archive.CreateEntryFromFile(ficFacturesListeXls.FullName, ficFacturesListeXls.Name)
                If ficFacturesListePdf.Exists Then archive.CreateEntryFromFile(ficFacturesListePdf.FullName, ficFacturesListePdf.Name)
            End Using

            ' The success message is shown before the temporary files are removed, and then the
            ' code skips the error block.
            GallaTor.UI.Core.UserMessage.MessageInformation("Fin d'extraction de fichier MUSE",
                                                              String.Concat("L'extraction des fichiers MUSE s'est terminée avec succès.", System.Environment.NewLine, "Le fichier '{0}' a été créé."), zipFilename)

            GoTo fin

' Clearing the zip name is the failure marker that the return logic below checks.
erreur:
            zipFilename = String.Empty
            GallaTor.UI.Core.UserMessage.MessageCritical("Erreur dans l'extraction du fichier MUSE", "L'export vers Muse va s'arrêter car une erreur s'est produite dans le traitement.")

' Shared cleanup for both paths: every temporary file that exists is deleted, whichever branch
' created it.
fin:

            If ficTiers.Exists Then ficTiers.Delete()
            If ficTiersEchantillon.Exists Then ficTiersEchantillon.Delete()
            If ficTiersReste.Exists Then ficTiersReste.Delete()
            If ficFactures.Exists Then ficFactures.Delete()
            If ficFacturesEchantillon.Exists Then ficFacturesEchantillon.Delete()
            If ficFacturesReste.Exists Then ficFacturesReste.Delete()
            If ficFacturesListeXls.Exists Then ficFacturesListeXls.Delete()
            If ficFacturesListePdf.Exists Then ficFacturesListePdf.Delete()
            If ficChecklist.Exists Then ficChecklist.Delete()

            ' Recursive delete also removes the sample, remainder and cleanup folders created
            ' above.
            If Directory.Exists(tempPath) Then Directory.Delete(tempPath, True)

            If String.IsNullOrEmpty(zipFilename) Then
                Return Nothing
            Else
                If resTiers Is Nothing Then
                    Return New ExportFactureResult(New FileInfo(zipFilename), Nothing)
                Else
                    ' The external tiers list has the type that EnvoyerMailFichierExport takes as
                    ' tiersAlerte.
                    Return New ExportFactureResult(New FileInfo(zipFilename), resTiers.TiersExternes)
                End If
            End If

        End Function

        ''' <summary>
        ''' Writes one line per article, for each invoice in collection order. An empty collection
        ''' creates no file and returns True. An empty line aborts with a message and False. An
        ''' IOException is reported and returns False. An OverflowException from GetLigneArticle is
        ''' not caught here and reaches the caller.
        ''' </summary>
        Private Shared Function ExporterFichierFacture(factures As FactureCollection, dtCreation As Date, exercice As GallaTor.Objets.References.Annee, factureFileName As String) As Boolean

            Try

                If factures.Count > 0 Then

                    Dim sLigne As String

                    ' The file is overwritten, not appended to, and uses Encoding.Default, the
                    ' system's default text encoding.
                    Dim swFacture As New StreamWriter(factureFileName, False, System.Text.Encoding.Default)
                    Using swFacture
                        For Each fact As Facture In factures

                            For Each art As Objets.Article In fact.Articles
                                sLigne = GetLigneArticle(fact, art, dtCreation, exercice)

                                ' An empty line means a direct-debit invoice with no adhesion or,
                                ' from 2014, with no SEPA RIB. ValiderTiers rejects both cases
                                ' beforehand.
                                If String.IsNullOrEmpty(sLigne) Then
                                    GallaTor.UI.Core.UserMessage.MessageCritical("Erreur dans l'extraction du fichier MUSE",
                                                                                   "L'export des factures pour le tiers <{0}> n'a pas pu se faire suite à une anomalie détectée dans la génération de la ligne d'article.", fact.Tiers.NumeroTiers)
                                    Return False
                                End If

                                If Not String.IsNullOrEmpty(sLigne) Then swFacture.WriteLine(sLigne)
                            Next

                        Next

                        ' Flushed explicitly before the Using block disposes the writer.
                        swFacture.Flush()
                    End Using

                End If

            Catch io As IOException
                GallaTor.UI.Core.UserMessage.MessageException(io)
                Return False
            End Try

            Return True

        End Function

        ''' <summary>
        ''' Tiers-cleanup entry point. It is allowed only in NettoyageTiersMuse mode with an
        ''' accounting set, and it returns the zip, or Nothing when no tiers was found or the export
        ''' failed.
        ''' </summary>
        Public Function ExporterInterfaceTiers(sDestinationPath As String, nbEchantillon As Integer) As FileInfo
            If _Mode = ModeExportMuse.NonDefini Then
                Throw New InvalidOperationException("L'export 'Interface Tiers' ne peut se faire car le mode d'initialisation de la classe <ExportMuse> n'est pas défini !")
            End If
            If _Mode <> ModeExportMuse.NettoyageTiersMuse Then
                Throw New InvalidOperationException("L'export 'Interface Tiers' ne peut se faire car le mode d'initialisation de la classe <ExportMuse> n'est pas défini sur <NettoyageTiersMuse> !")
            End If
            If _Compta Is Nothing Then
                Throw New InvalidOperationException("L'export 'Interface Tiers' ne peut se faire car le mode d'initialisation de la classe <ExportMuse> est défini sur <NettoyageTiersMuse> et l'objet à traiter n'est pas initialisé !")
            End If

            If _Mode = ModeExportMuse.NettoyageTiersMuse Then
                Dim res As TiersResult = InternalExporterInterfaceTiers(_Compta, sDestinationPath, nbEchantillon)
                ' Passed and File are set only after the zip exists, so a failed run returns
                ' Nothing rather than a missing file.
                Return If(res IsNot Nothing AndAlso res.Passed, res.File, Nothing)
            Else
                Throw New InvalidOperationException("L'export 'Interface Tiers' ne peut se faire car le mode d'initialisation <{0}> de la classe <ExportMuse> n'est pas géré !".ToFormatInvariant([Enum].GetName(GetType(ModeExportMuse), _Mode)))
            End If
        End Function

        ''' <summary>
        ''' Discount-reset export in a single file (no sample), its tiers in the given order.
        ''' </summary>
        Public Function ExporterInterfaceTiers(sDestinationPath As String, tri As ModeTriExport) As FileInfo
            ' In the wrong mode or without an accounting, this overload calls the other one, which
            ' throws the matching error. With a size of 0 no sample is built, so one file holds
            ' every tiers.
            If _Mode <> ModeExportMuse.NettoyageTiersMuse OrElse _Compta Is Nothing Then
                Return ExporterInterfaceTiers(sDestinationPath, 0)
            End If
            Dim res As TiersResult = InternalExporterInterfaceTiers(_Compta, sDestinationPath, 0, tri)
            Return If(res IsNot Nothing AndAlso res.Passed, res.File, Nothing)
        End Function

        ''' <summary>
        ''' Loads the tiers that carry a discount for the accounting and optionally sorts them. It
        ''' splits them into a sample and a remainder, writes their lines with a discount of 0, and
        ''' zips the files under a name that includes today's date. It returns Nothing when no tiers
        ''' qualify, and otherwise a TiersResult whose Passed flag reports success.
        ''' </summary>
        Private Function InternalExporterInterfaceTiers(compta As Lordaren.InterServices.Objets.Comptabilite, sDestinationPath As String, nbEchantillon As Integer, Optional tri As ModeTriExport = ModeTriExport.Aucun) As TiersResult
            Dim result As TiersResult
            ' Same temporary folder name as the invoice export, under the destination, and deleted
            ' recursively at the end.
            Dim tempPath As String = sDestinationPath & "\temp_zip"

            Dim resTiers As New TiersResult
            Dim foundTiers As TiersMuseCollection = TiersMuseCollection.LoadAvecRemise(compta)
            If tri = ModeTriExport.ParNumeroTiers AndAlso foundTiers IsNot Nothing Then
                ' Ordinal order compares character codes. For example, "M100" comes before "M20",
                ' and upper-case codes come before lower-case ones.
                foundTiers = TiersMuseCollection.NewInstance(foundTiers.OrderBy(Function(ti) ti.CodeTiers, StringComparer.Ordinal))
            End If
            If foundTiers Is Nothing OrElse foundTiers.Count = 0 Then
                ' The message shows the _Compta field, which is the same object passed in as
                ' compta when this class calls the method.
                GallaTor.UI.Core.UserMessage.MessageCritical("Pas de tiers à mettre à jour", "L'extration d'un fichier de mise à zero de la remise sur les tiers n'a pas abouti car aucun tiers ne comporte de remise pour la comptabilité '{0}'.", _Compta.IdComptabilite)
                Return Nothing
            End If

            Directory.CreateDirectory(tempPath)
            Directory.CreateDirectory(tempPath & "\{0} premiers".ToFormatInvariant(nbEchantillon))
            Directory.CreateDirectory(tempPath & "\reste")
            Dim ficTiers As New System.IO.FileInfo(tempPath & "\MS_TIERS.TXT")
            Dim ficTiersEchant As New System.IO.FileInfo(tempPath & "\{0} premiers\MS_TIERS.TXT".ToFormatInvariant(nbEchantillon))
            Dim ficTiersReste As New System.IO.FileInfo(tempPath & "\reste\MS_TIERS.TXT")

            ' Both collections stay empty unless the split below applies, and the empty sample
            ' then selects the single-file branch.
            Dim tiersEchant As TiersMuseCollection = TiersMuseCollection.NewInstance
            Dim tiersReste As TiersMuseCollection = TiersMuseCollection.NewInstance
            '' calcul de l'échantillon
            If foundTiers.Count >= nbEchantillon And nbEchantillon > 0 Then

                ' The first nbEchantillon tiers, in loaded or sorted order, form the sample and
                ' the rest form the remainder. For example, 25 tiers with a size of 10 give 10 and
                ' 15. With fewer tiers than the size, or a size of 0, nothing is split.
                For Each ti As TiersMuse In foundTiers
                    If tiersEchant.Count < nbEchantillon Then
                        tiersEchant.Add(ti)
                    Else
                        tiersReste.Add(ti)
                    End If
                Next

            End If

            ' A non-empty sample selects the two-file layout. An empty remainder writes no file
            ' but still passes.
            If tiersEchant.Count > 0 Then

                ' A discount of 0 is written for every tiers; this is what resets the discount in
                ' Muse.
                Dim resultTiersEchant As TiersResult = ExporterFichierTiers(ModeFichierTiersMuse.MuseClassique, tiersEchant, ficTiersEchant.FullName, 0)
                Dim resultTiersReste As TiersResult = ExporterFichierTiers(ModeFichierTiersMuse.MuseClassique, tiersReste, ficTiersReste.FullName, 0)

                ' Or evaluates both results; a failure on either half skips the zip and goes to
                ' cleanup.
                If Not resultTiersEchant.Passed Or Not resultTiersReste.Passed Then GoTo erreur
                resTiers.AddTiersExterne(resultTiersEchant)
                resTiers.AddTiersExterne(resultTiersReste)
            Else
                Dim resultTiers As TiersResult = ExporterFichierTiers(ModeFichierTiersMuse.MuseClassique, foundTiers, ficTiers.FullName, 0)
                If Not resultTiers.Passed Then GoTo erreur
                resTiers.AddTiersExterne(resultTiers)
            End If


            ' The date is formatted as day-month-year with dashes in the invariant culture, so a
            ' second run on the same day replaces the earlier zip.
            Dim zipFilename As String = sDestinationPath & "\Nettoyage remise tiers - {0} - {1}.zip".ToFormatInvariant(_Compta.Libelle, DateTime.Now.ToString("dd-MM-yyyy", Globalization.CultureInfo.InvariantCulture))
            If File.Exists(zipFilename) Then File.Delete(zipFilename)
            Using archive As ZipArchive = ZipFile.Open(zipFilename, ZipArchiveMode.Create)
                If ficTiersEchant.Exists Then archive.CreateEntryFromFile(ficTiersEchant.FullName, "{0} premiers\{1}".ToFormatInvariant(nbEchantillon, ficTiersEchant.Name))
                If ficTiersReste.Exists Then archive.CreateEntryFromFile(ficTiersReste.FullName, "reste\{0}".ToFormatInvariant(ficTiersReste.Name))
                If ficTiers.Exists Then archive.CreateEntryFromFile(ficTiers.FullName, ficTiers.Name)
            End Using

            GallaTor.UI.Core.UserMessage.MessageInformation("Fin d'extraction de fichier MUSE",
                                                              "L'extraction des fichiers MUSE s'est terminée avec succès." & System.Environment.NewLine & "Le fichier '{0}' a été créé.", zipFilename)

            GoTo [end]

' Clearing the name stops the result from getting a file or the Passed flag.
erreur:
            zipFilename = String.Empty
            GallaTor.UI.Core.UserMessage.MessageCritical("Erreur dans l'extraction du fichier MUSE", "L'export vers Muse va s'arrêter car une erreur s'est produite dans le traitement.")

' The cleanup runs on both paths and removes all three possible tiers files and the working
' folder.
[end]:
            If ficTiers.Exists Then ficTiers.Delete()
            If ficTiersEchant.Exists Then ficTiersEchant.Delete()
            If ficTiersReste.Exists Then ficTiersReste.Delete()

            If Directory.Exists(tempPath) Then Directory.Delete(tempPath, True)

            ' Only a successful run marks the result as passed. A failed run still returns the
            ' object, with Passed left False.
            If Not String.IsNullOrEmpty(zipFilename) Then
                resTiers.SetFile(New FileInfo(zipFilename))
                resTiers.SetResultOK()
            End If

            result = resTiers

            Return result

        End Function

        ''' <summary>
        ''' Writes one tiers line per Bellemex enterprise found in the invoices. It returns a result
        ''' whose Passed value is False on any error.
        ''' </summary>
        Private Shared Function ExporterFichierTiers(mode As Lordaren.InterServices.Objets.ModeFichierTiersMuse, compta As Comptabilite, factures As FactureCollection, tiersFileName As String, eraseRemiseClient As Boolean) As TiersResult
            ' Every early return before SetResultOK reports a failure.
            Dim result As New TiersResult
            If compta Is Nothing Then
                GallaTor.UI.Core.UserMessage.MessageCritical("Erreur dans l'extraction des tiers", "La comptabilité sur laquelle est faite l'extration n'est pas définie.")
                Return result
            End If
            If factures Is Nothing Then
                GallaTor.UI.Core.UserMessage.MessageCritical("Erreur dans l'extraction des tiers", "La listes des factures sur laquelle est faite l'extration n'est pas définie.")
                Return result
            End If
            If String.IsNullOrEmpty(tiersFileName) Then
                GallaTor.UI.Core.UserMessage.MessageCritical("Erreur dans l'extraction des tiers", "Le nom de fichier pour l'extraction n'est pas défini.")
                Return result
            End If

            ' Extraction des tiers uniques de cette demande
            Dim enterprises As New Dictionary(Of String, EntrepriseBellemex)

            ' Every invoice of one tiers in the batch must have the same discount rate. For
            ' example, rates of 5 and 5 pass, while 5 and 0 stop the export before any file is
            ' written.
            Dim remises As New Dictionary(Of String, Decimal)
            For Each fact As Facture In factures
                Dim sCodeOct As String = fact.Tiers.CodeBellemex
                ' Invoices are grouped by Bellemex code, so each enterprise is loaded once and
                ' written at most once.
                If Not enterprises.ContainsKey(sCodeOct) Then
                    ' An enterprise that cannot be loaded stops everything at once; the tiers file
                    ' has not been opened yet.
                    Dim ent As EntrepriseBellemex = EntrepriseBellemex.LoadCodeBellemex(sCodeOct)
                    If ent Is Nothing Then
                        GallaTor.UI.Core.UserMessage.MessageCritical("Erreur dans l'extraction des tiers", "L'export vers Muse va s'arrêter car un tiers n'a pas pû être chargé correctement.")
                        Return result
                    Else
                        enterprises.Add(sCodeOct, ent)
                    End If
                End If
                If Not remises.ContainsKey(sCodeOct) Then
                    remises.Add(sCodeOct, fact.TauxRemiseFacture)
                ElseIf remises(sCodeOct) <> fact.TauxRemiseFacture Then
                    GallaTor.UI.Core.UserMessage.MessageCritical("Erreur dans l'extraction des tiers", "L'export vers Muse va s'arrêter car le tiers '{0}' a plusieures factures dans ce lot dont le taux de remise n'est pas identique.", sCodeOct)
                    Return result
                End If
            Next

            ' The Order By below uses the default string comparer, which is culture-sensitive,
            ' unlike the ordinal sort in the tiers cleanup.
            Dim sortedEnterprises As EntrepriseBellemexCollection

            ' The lines are written in Bellemex code order, not in invoice order.
            sortedEnterprises = EntrepriseBellemexCollection.NewInstance(
                                    From ent As EntrepriseBellemex In enterprises.Values
                                    Select ent Order By ent.CodeBellemex)

            Dim sLigne As String

            Try
                Dim numEnterpriseWithFacts As Integer = 0
                Dim hasError As Boolean = False
                ' With no enterprises, no file is written and the result still passes.
                If sortedEnterprises.Count > 0 Then

                    Dim swLigneTiers As New StreamWriter(tiersFileName, False, System.Text.Encoding.Default)
                    Using swLigneTiers

                        For Each ent As EntrepriseBellemex In sortedEnterprises

                            ' A tiers missing from Muse is looked up as an external tiers. When
                            ' found, it gets no line and goes into the warning list. When neither
                            ' lookup succeeds, an error is flagged but the loop goes on, so every
                            ' missing tiers is reported before the method returns.
                            Dim enterpriseMuse As ComptaMuse.Objets.TiersMuse = ent.GetTiersMuse(compta)
                            If enterpriseMuse Is Nothing Then
                                Dim enterpriseExternalMuse As TiersExterneMuse = ent.GetTiersExterneMuse(compta)
                                If enterpriseExternalMuse Is Nothing Then
                                    GallaTor.UI.Core.UserMessage.MessageCritical("Erreur dans l'extraction des tiers", "L'export vers Muse va s'arrêter car un tiers ({0}) n'a pas pû être chargé correctement depuis la base Muse.", ent.CodeBellemex)
                                    hasError = True
                                Else
                                    result.AddTiersExterne(enterpriseExternalMuse)
                                End If
                            Else
                                sLigne = String.Empty
                                ' Only tiers whose batch discount is not zero get a line. For
                                ' example, a rate of 0.05 writes 0.05, or 0 when eraseRemiseClient
                                ' is set, while a rate of 0 writes nothing.
                                If remises(ent.CodeBellemex) <> 0 Then
                                    If eraseRemiseClient Then
                                        sLigne = enterpriseMuse.GetLigneTiers(mode, 0)
                                    Else
                                        sLigne = enterpriseMuse.GetLigneTiers(mode, remises(ent.CodeBellemex))
                                    End If
                                End If
                                ' Only non-empty lines are written and counted.
                                If Not String.IsNullOrEmpty(sLigne) Then
                                    swLigneTiers.WriteLine(sLigne)
                                    numEnterpriseWithFacts += 1
                                End If
                            End If
                        Next

                        swLigneTiers.Flush()
                    End Using

                    ' A file with no lines is deleted, so the zip contains no empty tiers file.
                    If numEnterpriseWithFacts = 0 Then File.Delete(tiersFileName)
                    ' The error flag is checked after the file is closed, so the file is complete
                    ' but the result still fails.
                    If hasError Then Return result
                End If

            Catch io As System.IO.IOException
                GallaTor.UI.Core.UserMessage.MessageException(io)
                Return result
            End Try

            result.SetResultOK()

            Return result

        End Function

        ''' <summary>
        ''' Writes one line per Muse tiers, all with the same discount value. An empty collection
        ''' creates no file and passes. A Nothing element stops the run, leaving the lines already
        ''' written in a file that the caller deletes during cleanup.
        ''' </summary>
        Private Shared Function ExporterFichierTiers(mode As Lordaren.InterServices.Objets.ModeFichierTiersMuse, colTiers As TiersMuseCollection, tiersFileName As String, remiseClient As Decimal) As TiersResult
            Dim result As New TiersResult
            If colTiers Is Nothing Then
                GallaTor.UI.Core.UserMessage.MessageCritical("Erreur dans l'extraction des tiers", "La listes des tiers Muse sur laquelle est faite l'extration n'est pas définie.")
                Return result
            End If
            If String.IsNullOrEmpty(tiersFileName) Then
                GallaTor.UI.Core.UserMessage.MessageCritical("Erreur dans l'extraction des tiers", "Le nom de fichier pour l'extraction n'est pas défini.")
                Return result
            End If

            Dim sLigne As String

            Try
                If colTiers.Count > 0 Then
                    Dim swLigneTiers As New StreamWriter(tiersFileName, False, System.Text.Encoding.Default)

                    Using swLigneTiers
                        For Each ti As TiersMuse In colTiers

                            If ti Is Nothing Then
                                GallaTor.UI.Core.UserMessage.MessageCritical("Erreur dans l'extraction des tiers", "L'export vers Muse va s'arrêter car un tiers n'a pas pû être chargé correctement depuis la base Muse.")
                                Return result
                            Else
                                ' Empty lines from GetLigneTiers are skipped without making the
                                ' run fail.
                                sLigne = ti.GetLigneTiers(mode, remiseClient)

                                If Not String.IsNullOrEmpty(sLigne) Then swLigneTiers.WriteLine(sLigne)
                            End If

                        Next

                        swLigneTiers.Flush()
                    End Using
                End If

            Catch io As System.IO.IOException
                GallaTor.UI.Core.UserMessage.MessageException(io)
                Return result
            End Try

            result.SetResultOK()

            Return result

        End Function

        ''' <summary>
        ''' Allowed only in Bordereau mode. The file MS_ENCAI.TXT is written directly into the
        ''' destination folder, not zipped, and the method returns it on success or Nothing on an IO
        ''' error.
        ''' </summary>
        Public Function ExporterInterfaceEncaissements(sDestinationPath As String) As FileInfo
            If _Mode = ModeExportMuse.NonDefini Then
                Throw New InvalidOperationException("L'export 'Interface Encaissement' ne peut se faire car le mode d'initialisation de la classe <ExportMuse> n'est pas défini !")
            End If
            If _Mode <> ModeExportMuse.Bordereau Then
                Throw New InvalidOperationException("L'export 'Interface Encaissement' ne peut se faire car le mode d'initialisation de la classe <ExportMuse> est défini sur un autre mode que <Bordereau> !")
            End If
            If _Mode = ModeExportMuse.Bordereau And _Bord Is Nothing Then
                Throw New InvalidOperationException("L'export 'Interface Encaissement' ne peut se faire car le mode d'initialisation de la classe <ExportMuse> est défini sur <Bordereau> et l'objet à traiter n'est pas initialisé !")
            End If

            Dim ficEncaissement As String = sDestinationPath & "\MS_ENCAI.TXT"
            If InternalExporterInterfaceEncaissements(ficEncaissement) Then Return New FileInfo(ficEncaissement) Else Return Nothing
        End Function

        ''' <summary>
        ''' Any existing file is replaced. Payments are written in ascending validation date, and
        ''' the recovery number starts at 1 and rises only when a line is written, so the numbers
        ''' stay consecutive; three payments give 1, 2 and 3. When the bordereau has no invoices, no
        ''' file is written, yet True is still returned.
        ''' </summary>
        Private Function InternalExporterInterfaceEncaissements(encaissementFileName As String) As Boolean
            Dim sLigne As String
            Dim iNumRecouvrement As Integer = 1
            If File.Exists(encaissementFileName) Then File.Delete(encaissementFileName)
            Try
                If _Bord.Factures.Count > 0 Then
                    Dim swLigneEncaissement As New StreamWriter(encaissementFileName, False, System.Text.Encoding.Default)
                    Using swLigneEncaissement
                        For Each pai As Paiement In _Bord.Paiements.OrderBy(Function(p) p.DateValidation)
                            ' GetLigneEncaissement throws InvalidOperationException for an invoice
                            ' without a numbered title. Only IOException is caught here, so that
                            ' exception reaches the caller.
                            sLigne = GetLigneEncaissement(pai.Facture, iNumRecouvrement)
                            If Not String.IsNullOrEmpty(sLigne) Then
                                swLigneEncaissement.WriteLine(sLigne)
                                iNumRecouvrement += 1
                            End If
                        Next
                        swLigneEncaissement.Flush()
                    End Using
                End If
            Catch io As IOException
                GallaTor.UI.Core.UserMessage.MessageException(io)
                GallaTor.UI.Core.UserMessage.MessageCritical("Erreur dans l'extraction du fichier MUSE", "L'export vers Muse va s'arrêter car une erreur s'est produite dans le traitement.")
                Return False
            End Try
            GallaTor.UI.Core.UserMessage.MessageInformation("Fin d'extraction de fichier MUSE",
                                                              "L'extraction des fichiers MUSE s'est terminée avec succès." & System.Environment.NewLine & "Le fichier '{0}' a été créé.", encaissementFileName)
            Return True
        End Function

        ''' <summary>
        ''' Checks the user, the execution context and the attachment. It builds an HTML body that
        ''' adds a warning table when external tiers are given, chooses the recipients, copies the
        ''' current user, attaches the zip and sends it through the context's SMTP client. It
        ''' returns False on a missing input or an SmtpException.
        ''' </summary>
        Public Shared Function EnvoyerMailFichierExport(ByVal util As LordarenUser, objetMail As String, corpsMail As String, pieceJointe As FileInfo, tiersAlerte As TiersExterneMuseCollection) As Boolean

            If util Is Nothing OrElse util.ContexteExecution Is Nothing Then
                GallaTor.UI.Core.UserMessage.MessageCritical("Impossible de générer le mail !", "L'utilisateur courant et/ou le contexte d'execution du programme ne sont pas définis.")
                Return False
            End If

            If pieceJointe Is Nothing OrElse Not pieceJointe.Exists Then
                GallaTor.UI.Core.UserMessage.MessageCritical("Impossible de générer le mail !", "La pièce jointe à transmettre par mail n'est pas définie ou n'est plus accessible.")
                Return False
            End If

            Dim mailContent As New System.Text.StringBuilder()

            ' One table row per external tiers, holding its id, company name and town. No table is
            ' added when the list is empty or Nothing.
            If tiersAlerte IsNot Nothing AndAlso tiersAlerte.Count > 0 Then
                mailContent.Append("<BR/><BR/><H2>Avertissement !</H2><BR/>Les tiers listés dans le tableau ci-dessous sont à récuperer dans Muse avant de faire l'import des factures dans MUSE :<BR/><BR/>")
                mailContent.Append("<TABLE>")
                For Each tiMuse As TiersExterneMuse In tiersAlerte
                    mailContent.Append("<TR><TD>{0}</TD><TD>{1}</TD><TD>{2}</TD></TR>".ToFormatInvariant(tiMuse.IdTiers, tiMuse.RaisonSociale, tiMuse.Commune))
                Next
                mailContent.Append("</TABLE>")
            End If
            Dim addressTo As String
            Dim addressCc As String() = Nothing
            ' In test mode, or on the Home site, only the context's designer address receives the
            ' mail. Otherwise the COMPTA_DEST_MAIL parameter is split on ';' and its first address
            ' becomes the To recipient.
            If GallaTor.Config.ApplicationContext.ModeTest Or util.ContexteExecution.Site = SiteExecProg.Home Then
                addressTo = util.ContexteExecution.MailConcepteur
            Else
                addressCc = RefParamDivers.GetTexteParam("COMPTA_DEST_MAIL").Split(";"c)
                addressTo = addressCc(0)
            End If

            Try
                Using ms As New System.Net.Mail.MailMessage("robot@envoi.example", addressTo, objetMail, "<HTML><STYLE type=""text/css""><!--BODY {font-family:Verdana} H1 {color:red; font-weight:bold; font-size:120%} TD {border: 1px solid black; padding: 5px} --></STYLE><BODY><H1>------ CECI EST UN MESSAGE GENERE AUTOMATIQUEMENT -------</H1><BR/></BR>" & corpsMail & mailContent.ToString() & "<BR/><BR/>Cordialement,</BODY></HTML>")

                    ' With several configured addresses, the rest are added as To recipients. For
                    ' example, "first;second;third" gives all three, with "first" skipped because
                    ' it is already present.
                    If addressCc IsNot Nothing AndAlso addressCc.Length > 1 Then
                        For Each toMail In addressCc
                            Dim mailAddr As New System.Net.Mail.MailAddress(toMail)
                            If Not ms.To.Contains(mailAddr) Then
                                ms.To.Add(mailAddr)
                            End If
                        Next
                    End If

                    ' The attachment is declared as application/zip and disposed after sending,
                    ' together with the message.
                    Using maAttachment As New System.Net.Mail.Attachment(pieceJointe.FullName, New System.Net.Mime.ContentType("application/zip"))
                        With ms
                            ' The current user is copied, which is the copy the success message
                            ' mentions.
                            .CC.Add(util.Courriel)

                            .IsBodyHtml = True

                            .Attachments.Add(maAttachment)

                            ' The SMTP client comes from the execution context and is disposed
                            ' right after Send.
                            Using sc As System.Net.Mail.SmtpClient = util.ContexteExecution.GetSmtpClient()
                                sc.Send(ms)
                            End Using
                        End With
                    End Using
                End Using

                GallaTor.UI.Core.UserMessage.MessageInformation("Mail envoyé !", "L'envoi du fichier d'export MUSE a bien été envoyé au service comptable." & System.Environment.NewLine & "Par ailleurs, une copie de ce message vous a été transmis pour information.")
                Return True
            Catch sEx As Net.Mail.SmtpException
                GallaTor.UI.Core.UserMessage.MessageException(sEx)
                Return False
            End Try

        End Function

#End Region

#Region "Private functions"

        ''' <summary>
        ''' Builds one invoice line as a series of fixed-width zones separated by single spaces. It
        ''' returns an empty string for a direct-debit invoice without an adhesion, or from 2014
        ''' without a SEPA RIB. It throws OverflowException when the quantity or the unit price text
        ''' is too long for its zone. Years up to 2013 carry the bank details in the line; from 2014
        ''' only the Muse RIB number is written.
        ''' </summary>
        Private Shared Function GetLigneArticle(fact As Facture, art As Objets.Article, dtCreaDemFact As DateTime, exerciceDemFact As GallaTor.Objets.References.Annee) As String

            Dim sLigne As New Text.StringBuilder
            Dim iban As AdhesionPrelAuto = Nothing
            Dim ligneTaH As TarifArticle = art.TarifArticle
            Dim ribMuse As RibMuse = Nothing

            If fact.TypeFacture = "P" Then
                iban = fact.AdhesionPrelevement
            End If

            ' An empty string here makes ExporterFichierFacture abort the whole file.
            If iban Is Nothing And fact.TypeFacture = "P" Then
                Return String.Empty
            Else
                ' From here on, a "P" invoice always has an adhesion, and from 2014 a RIB as well,
                ' which the bank zones below rely on.
                If iban IsNot Nothing Then ribMuse = iban.RibSepaMuse

                If ribMuse Is Nothing And fact.TypeFacture = "P" And exerciceDemFact >= 2014 Then
                    Return String.Empty
                End If

                ' The queue feeds the three comment zones below. Each zone takes the next piece,
                ' or becomes blank when the queue is empty.
                Dim splitCommentaires As Queue(Of String) = BaseExportFacture.SplitComment(art.Observations, 50, 3, " "c)

                Dim tiers As InterServices.Objets.Tiers = fact.Tiers

                ' Only Cheptel tiers fill the first 9-character zone with their number; other
                ' tiers leave it blank.
                If tiers.NumeroTiers.TypeTiers = TypeTiersEnum.Cheptel Then
                    sLigne.Append(tiers.NumeroTiers.Numero.ToLimitedString(9, " "c))
                Else
                    sLigne.Append(" "c, 9)
                End If
                sLigne.Append(" "c)
                ' The Bellemex code takes a 15-character zone, followed by blank 9- and
                ' 5-character zones.
                sLigne.Append(tiers.CodeBellemex.ToLimitedString(15, " "c))
                sLigne.Append(" "c)
                sLigne.Append(" "c, 9)
                sLigne.Append(" "c)
                sLigne.Append(" "c, 5)
                sLigne.Append(" "c)
                ' The tiers number is written again here, in an 8-character zone, for every tiers
                ' type.
                sLigne.Append(tiers.NumeroTiers.Numero.ToLimitedString(8, " "c))
                sLigne.Append(" "c)
                sLigne.Append(" "c, 1)
                sLigne.Append(" "c)
                ' The value date is written as ddMMyyyy, which fills exactly 8 characters.
                sLigne.Append(fact.DateValeur.ToCustomString("ddMMyyyy").ToLimitedString(8, " "c))
                sLigne.Append(" "c)
                ' Before 2014 the full category reference code identifies the product. From 2014
                ' on, the technical identifier is used instead, which is the one ValiderProduits
                ' checks against Bellemex and Muse.
                If exerciceDemFact < 2014 Then
                    sLigne.Append(art.TarifArticle.CodeCatRefComplet.ToLimitedString(15, " "c))
                Else
                    sLigne.Append(art.TarifArticle.IdentifiantTechnique.ToLimitedString(15, " "c))
                End If
                sLigne.Append(" "c)
                ' The quantity is formatted with 3 decimals, then its trailing zeros and dot are
                ' removed. For example, 2.500 becomes "2.5" and is padded to "0002.5", and 3.000
                ' becomes "000003". Text without a dot, such as "100", is left as it is.
                Dim qte As String = art.NombreElement.ToNumberInvariantStringWithoutThousandSeparator(3)
                While qte.Contains(".") And (qte.EndsWith("0", StringComparison.Ordinal) Or qte.EndsWith(".", StringComparison.Ordinal))
                    qte = qte.Substring(0, qte.Length - 1)
                End While
                ' The zone holds 6 characters; for example, 12345.670 trims to "12345.67", which
                ' is 8 characters and throws.
                If qte.Length > 6 Then
                    Throw New OverflowException("La quantité '{0}' convertie en texte de l'article n°{1} dépasse la zone de 6 caractères disponible dans le fichier d'export MUSE.".ToFormatInvariant(qte, art.IdArticle))
                End If
                sLigne.Append(qte.PadLeft(6, "0"c))
                sLigne.Append(" "c)
                ' The unit price is written for old tariffs, or for every tariff when the
                ' EXP_MUSE_FILL_PX_HT parameter is on. Otherwise the 13-character zone is left
                ' blank.
                Dim fillPu As Boolean = InterServices.Objets.RefParamDivers.GetBooleanParam("EXP_MUSE_FILL_PX_HT")
                If ligneTaH.EstAncienTarif(dtCreaDemFact, exerciceDemFact) Or fillPu Then
                    ' Unlike the quantity, the price keeps its 3 decimals and is padded with
                    ' spaces, not zeros; for example, 12.5 becomes "12.500" right-aligned in 13
                    ' characters.
                    Dim pu As String = ligneTaH.MontantUnitHT.ToNumberInvariantStringWithoutThousandSeparator(3)
                    If pu.Length > 13 Then
                        Throw New OverflowException("Le montant HT '{0}' converti en texte de l'article n°{1} dépasse la zone de 13 caractères disponible dans le fichier d'export MUSE.".ToFormatInvariant(pu, art.IdArticle))
                    End If
                    sLigne.Append(pu.PadLeft(13, " "c))
                Else
                    sLigne.Append(" "c, 13)
                End If
                sLigne.Append(" "c)
                sLigne.Append(" "c, 13)
                sLigne.Append(" "c)
                ' For the CONT_LAIT service, all three comment zones stay blank whatever the
                ' observations hold.
                If fact.Prestation IsNot Nothing AndAlso fact.Prestation.CodePrestation = "CONT_LAIT" Then
                    sLigne.Append(" "c, 50)
                ElseIf splitCommentaires.Count > 0 Then
                    sLigne.Append(splitCommentaires.Dequeue.ToLimitedString(50, " "c))
                Else
                    sLigne.Append(" "c, 50)
                End If
                sLigne.Append(" "c)
                If fact.Prestation IsNot Nothing AndAlso fact.Prestation.CodePrestation = "CONT_LAIT" Then
                    sLigne.Append(" "c, 50)
                ElseIf splitCommentaires.Count > 0 Then
                    sLigne.Append(splitCommentaires.Dequeue.ToLimitedString(50, " "c))
                Else
                    sLigne.Append(" "c, 50)
                End If
                sLigne.Append(" "c)
                If fact.Prestation IsNot Nothing AndAlso fact.Prestation.CodePrestation = "CONT_LAIT" Then
                    sLigne.Append(" "c, 50)
                ElseIf splitCommentaires.Count > 0 Then
                    sLigne.Append(splitCommentaires.Dequeue.ToLimitedString(50, " "c))
                Else
                    sLigne.Append(" "c, 50)
                End If
                sLigne.Append(" "c)
                ' The VAT sector type fills a 4-character zone, followed by three blank
                ' 1-character zones.
                sLigne.Append(art.TarifArticleTypeSecteurTva.ToLimitedString(4, " "c))
                sLigne.Append(" "c)
                sLigne.Append(" "c, 1)
                sLigne.Append(" "c)
                sLigne.Append(" "c, 1)
                sLigne.Append(" "c)
                sLigne.Append(" "c, 1)
                sLigne.Append(" "c)
                ' Only direct-debit invoices up to 2013 carry the bank code, branch, account, RIB
                ' key, IBAN and BIC taken from the adhesion; all other invoices get blanks.
                If fact.TypeFacture = "P" And exerciceDemFact <= 2013 Then
                    sLigne.Append(iban.CodeBanque.ToLimitedString(5, " "c))
                Else
                    sLigne.Append(" "c, 5)
                End If
                sLigne.Append(" "c)
                If fact.TypeFacture = "P" And exerciceDemFact <= 2013 Then
                    sLigne.Append(iban.CodeGuichet.ToLimitedString(5, " "c))
                Else
                    sLigne.Append(" "c, 5)
                End If
                sLigne.Append(" "c)
                If fact.TypeFacture = "P" And exerciceDemFact <= 2013 Then
                    sLigne.Append(iban.NumCompte.ToLimitedString(11, " "c))
                Else
                    sLigne.Append(" "c, 11)
                End If
                sLigne.Append(" "c)
                If fact.TypeFacture = "P" And exerciceDemFact <= 2013 Then
                    sLigne.Append(iban.CleRib.ToLimitedString(2, " "c))
                Else
                    sLigne.Append(" "c, 2)
                End If
                sLigne.Append(" "c)
                ' From 2014, a direct-debit invoice gives only its Muse RIB number as a
                ' 4-character number; the earlier empty-string return guarantees that ribMuse is
                ' set.
                If fact.TypeFacture = "P" And exerciceDemFact >= 2014 Then
                    sLigne.Append(ribMuse.NumeroRib.ToNumberFixedString(4))
                Else
                    sLigne.Append(" "c, 4)
                End If
                sLigne.Append(" "c)
                If fact.TypeFacture = "P" And exerciceDemFact <= 2013 Then
                    sLigne.Append(iban.Iban.ToLimitedString(34, " "c))
                Else
                    sLigne.Append(" "c, 2)
                End If
                sLigne.Append(" "c)
                If fact.TypeFacture = "P" And exerciceDemFact <= 2013 Then
                    sLigne.Append(iban.Bic.ToLimitedString(11, " "c))
                Else
                    sLigne.Append(" "c, 2)
                End If

                sLigne.Append(" "c)
                ' The line ends with a blank 5-character zone.
                sLigne.Append(" "c, 5)

                Return sLigne.ToString
            End If

        End Function

        ''' <summary>
        ''' Builds one payment line for an invoice's Muse title, using the given recovery number. It
        ''' throws InvalidOperationException when the invoice has no title or its title has no
        ''' invoice number. The year and month come from the current date, not from the invoice.
        ''' </summary>
        Private Shared Function GetLigneEncaissement(ByVal fact As Facture, ByVal numRecouvrement As Integer) As String
            Dim sLigne As New System.Text.StringBuilder

            If Not fact.HasTitre Then
                Throw New InvalidOperationException("La facture n°{0} doit avoir un numéro de titre rattaché.".ToFormatInvariant(fact.IdFacture))
            End If
            If String.IsNullOrEmpty(fact.TitreMuse.NumeroFacture) Then
                Throw New InvalidOperationException("La facture n°{0} doit avoir un titre rattaché qui comporte un numéro de facture.".ToFormatInvariant(fact.IdFacture))
            End If

            '01-Codeté 
            sLigne.Append("00001")
            sLigne.Append(" "c)
            '02-NumJournal
            sLigne.Append("01")

            sLigne.Append(" "c)
            ' The exercise is built from today's date, so a payment exported in a new year carries
            ' that new year.
            Dim exerAsked As New GallaTor.Objets.References.Annee(Date.Now)
            '03-annee
            sLigne.Append(exerAsked.Notation4Chiffres)
            sLigne.Append(" "c)

            sLigne.Append("RE")
            sLigne.Append(" "c)

            '04-nummois ENTIER => numéro de recouvrement
            sLigne.Append(numRecouvrement.ToNumberInvariantString.ToLimitedString(7, " "c))
            sLigne.Append(" "c)

            sLigne.Append("RC")
            sLigne.Append(" "c)

            '10-refPIece initialisé avec une chaine a blanc
            sLigne.Append(" "c, 8)
            sLigne.Append(" "c)

            '11-nummois c'est a dire le mois de facturation de 1 a 12
            sLigne.Append(Date.Now.Month.ToNumberInvariantString.ToLimitedString(2, " "c))
            sLigne.Append(" "c)
            sLigne.Append(" "c, 15)
            sLigne.Append(" "c)
            'Numero du titre
            sLigne.Append("RT")
            sLigne.Append(" "c)
            sLigne.Append("BU")
            sLigne.Append(" "c)
            ' The title's own year, unlike the exercise written earlier, which follows today's
            ' date.
            sLigne.Append(fact.AnneeTitre.Notation4Chiffres)
            sLigne.Append(" "c)
            sLigne.Append("OR")
            sLigne.Append(" "c)
            ' The nature, tiers code and invoice number of the Muse title identify the receivable
            ' that the payment settles.
            sLigne.Append(fact.TitreMuse.NatureTiers.ToLimitedString(1, " "c))
            sLigne.Append(" "c)
            sLigne.Append(fact.TitreMuse.CodeTiers.ToLimitedString(15, " "c))
            sLigne.Append(" "c)
            sLigne.Append(fact.TitreMuse.NumeroFacture.ToLimitedString(20, " "c))
            sLigne.Append(" "c)
            sLigne.Append(" "c, 20)
            sLigne.Append(" "c)
            sLigne.Append(" "c, 30)
            sLigne.Append(" "c)
            sLigne.Append(" "c, 30)
            sLigne.Append(" "c)

            ' The amount is trimmed like the article quantity, so 150.000 gives "150" and 99.990
            ' gives "99.99". It is then padded with leading zeros to 17 characters, and longer
            ' text throws.
            Dim montant As String = fact.MontantTotal.ToNumberInvariantStringWithoutThousandSeparator(3)
            While montant.Contains(".") And (montant.EndsWith("0", StringComparison.Ordinal) Or montant.EndsWith(".", StringComparison.Ordinal))
                montant = montant.Substring(0, montant.Length - 1)
            End While
            If montant.Length > 17 Then
                Throw New OverflowException("Le montant '{0}' converti en texte de la facture n°{1} dépasse la zone de 17 caractères disponible dans le fichier d'export MUSE.".ToFormatInvariant(montant, fact.IdFacture))
            End If
            sLigne.Append(montant.PadLeft(17, "0"c))
            sLigne.Append(" "c)
            ' The currency is always written as EUR, followed by two blank 10-character zones.
            sLigne.Append("EUR")
            sLigne.Append(" "c)
            sLigne.Append(" "c, 10)
            sLigne.Append(" "c)
            sLigne.Append(" "c, 10)
            sLigne.Append(" "c)

            Return sLigne.ToString()
        End Function

#End Region

    End Class

End Namespace
