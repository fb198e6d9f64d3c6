' Checks a lot of invoices against BELLEMEX and, when the checks pass, packages it for import.
' ExporterBellemex is the only public entry point: it runs ValiderProduits, then ValiderTiers, and
' only then InternalExporterBellemex. That last step writes the CSV through
' ExporterFichierFacture, plus the Excel list and the PDF listing, into a temp_zip folder, zips
' them into the destination and deletes the temp files. CSV lines are built field by field by
' GetLigneArticle and, for CVO invoices, by GetLignes_MentionsATM through
' GetLigneCommentaireFacture, all sharing the order title from GetTitreCommande. Failures inside
' ExporterBellemex are shown to the user through UserMessage and end in a Nothing result.
Imports System.IO.Compression
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Process
Imports Lordaren.InterServices.Objets
Imports GallaTor.Extensions
Imports GallaTor.UI.Core

Namespace Process.Export

    ''' <summary>
    ''' Exports one lot of invoices to BELLEMEX. Prices and tiers are checked first, then a CSV of
    ''' invoice lines, an Excel list and a PDF listing are built in a temp folder and zipped into
    ''' the destination folder.
    ''' </summary>
    Public NotInheritable Class ExportBellemex
        Inherits BaseExportFacture


        ''' <summary>
        ''' The lot to export, set only in the constructor; its invoices, accounting year and labels
        ''' feed every step of the export.
        ''' </summary>
        Private ReadOnly _Lot As IExportableFacturation


#Region " Constructeur(s) "

        ''' <summary>
        ''' Only a DemandeFacturation is accepted here, and a Nothing argument fails at construction
        ''' rather than at export time.
        ''' </summary>
        Public Sub New(demFact As DemandeFacturation)
            If demFact Is Nothing Then Throw New ArgumentNullException("demFact")
            _Lot = demFact
        End Sub

#End Region

#Region " Méthode(s) "

        ''' <summary>
        ''' Runs the price check, then the tiers check, then the file export, stopping at the first
        ''' step that fails. The result is Nothing when a check fails, when the file export fails,
        ''' or when an exception escapes. ignoredAnomalies is passed unchanged to the tiers checker.
        ''' </summary>
        Public Function ExporterBellemex(sDestinationPath As String,
                                        ignoredAnomalies As Bellemex.Process.AnomalieTiersSet) As ExportFactureResult

            Try

                ' The price check comes first, so a lot with price anomalies never reaches the
                ' tiers check and the user sees only the price warnings.
                If Not ValiderProduits(Me._Lot.FacturesLot, Me._Lot.AnneeComptable) Then Return Nothing
                If Not ValiderTiers(Me._Lot.FacturesLot, ignoredAnomalies) Then Return Nothing

                Return InternalExporterBellemex(Me._Lot, sDestinationPath)

            Catch ex As Exception
                ' Catches what the inner steps let through, such as the InvalidOperationException
                ' from GetTitreCommande or a failed cast to Bordereau.
                UserMessage.MessageCritical("ERREUR !", ex.Message)
            End Try

            ' Reached only after an exception was caught, once its message has already been shown.
            Return Nothing

        End Function

        ''' <summary>
        ''' A tarif already flagged is skipped, but a tarif that passes is not recorded. It is
        ''' looked up again in BELLEMEX for every article that uses it, each time at that article's
        ''' invoice date. Each flagged tarif gets one warning, because the dictionary is keyed on
        ''' its id.
        ''' </summary>
        Private Shared Function ValiderProduits(factures As FactureCollection, exercice As GallaTor.Objets.References.Annee) As Boolean

            ' Lots from accounting years before 2014 skip the price check entirely and pass.
            If exercice < 2014 Then Return True

            ' Holds each anomalous tarif once. The key is the article's CodeTarifArticle when the
            ' tarif or its reference is missing, and the tarif's IdTarifArticle otherwise. The
            ' value is Nothing when no tarif is attached at all.
            Dim dicoTarifsAvecEcarts As New Dictionary(Of Int32, TarifArticle)

            For Each fact In factures
                For Each art In fact.Articles

                    If dicoTarifsAvecEcarts.ContainsKey(art.CodeTarifArticle) Then Continue For

                    ' A tarif that exists but has no reference is flagged here without setting
                    ' Tag, so its message below depends on whatever Tag already holds.
                    If art.TarifArticle Is Nothing OrElse art.TarifArticle.Reference Is Nothing Then

                        dicoTarifsAvecEcarts.Add(art.CodeTarifArticle, art.TarifArticle)

                    Else

                        Dim t = art.TarifArticle
                        Dim sCodeExterne = t.Reference.CodeExterne

                        ' A blank or whitespace-only external code counts as missing.
                        If String.IsNullOrWhiteSpace(sCodeExterne) Then
                            t.Tag = TarifError.NoCodeExterne
                            dicoTarifsAvecEcarts.Add(t.IdTarifArticle, t)
                        Else

                            ' The BELLEMEX product is looked up by the tarif's technical
                            ' identifier, not by its external code.
                            Dim prodBellemex = Bellemex.Objets.Produit.LoadIdentifiantTechnique(t.IdentifiantTechnique)

                            If prodBellemex Is Nothing Then
                                t.Tag = TarifError.BellemexNotFound
                                dicoTarifsAvecEcarts.Add(t.IdTarifArticle, t)
                            Else

                                ' The BELLEMEX price is taken at the invoice's value date, so the
                                ' same tarif can pass for one invoice and fail for another.
                                Dim tarifBellemex = Bellemex.Objets.TarifProduit.Load(fact.DateValeur, prodBellemex)

                                If tarifBellemex Is Nothing Then
                                    t.Tag = TarifError.BellemexNotFound
                                    dicoTarifsAvecEcarts.Add(t.IdTarifArticle, t)
                                Else
                                    ' Both prices are rounded to two decimals before comparing, so
                                    ' 10.001 and 10.004 both become 10.00 and count as equal. Only
                                    ' differences visible at cent level are flagged.
                                    If t.MontantUnitHT.Arrondi(2) <> tarifBellemex.PrixUnitaireHT.Arrondi(2) Then
                                        t.Tag = TarifError.BellemexDiff
                                        dicoTarifsAvecEcarts.Add(t.IdTarifArticle, t)
                                    End If
                                End If

                            End If

                        End If

                    End If

                Next
            Next

            ' An empty dictionary means every article's tarif passed.
            If dicoTarifsAvecEcarts.Count = 0 Then Return True

            ' Shows one warning per flagged entry, in the dictionary's enumeration order.
            For Each kv In dicoTarifsAvecEcarts

                Dim t = kv.Value
                ' A Nothing value means the article had no tarif, so the only thing to show is the
                ' article's tarif code from the key.
                If t Is Nothing Then
                    UserMessage.MessageWarning("Incohérence dans un tarif !", "Le contrôle du tarif (code '{0}') a généré l'anomalie suivante : {1}{2}", kv.Key, Environment.NewLine, "Aucun tarif n'est rattaché à l'article.")
                    Continue For
                End If

                Dim msg As String
                ' Tag is stored as Object and converted back to TarifError to pick the text.
                ' NonDefini and any unknown value both give the generic message.
                Select Case CType(t.Tag, TarifError)
                    Case TarifError.NoCodeExterne : msg = "La référence du tarif ne dispose pas de code externe."
                    Case TarifError.BellemexNotFound : msg = "Pas de correspondance dans la base BELLEMEX."
                    Case TarifError.BellemexDiff : msg = "Tarif différent dans la base BELLEMEX."
                    Case TarifError.NonDefini : msg = "Autre anomalie détectée."
                    Case Else : msg = "Autre anomalie détectée."
                End Select

                UserMessage.MessageWarning("Incohérence dans un tarif !", "Le contrôle du tarif '{0}' (code '{1}') a généré l'anomalie suivante : {2}{3}", t.Libelle, t.IdentifiantTechnique, Environment.NewLine, msg)

            Next

            ' After all warnings, a single critical message closes the check and the export is
            ' refused.
            UserMessage.MessageCritical("Export BELLEMEX impossible", "L'export BELLEMEX ne peut se faire correctement car un certain nombre d'incohérences ont été détectées sur les tarifs.")
            Return False

        End Function


        ''' <summary>
        ''' Fails an empty lot outright. Otherwise it checks each invoice and its tiers, shows one
        ''' warning per failing invoice, then one summary if any failed. For example, with five
        ''' invoices where one does not validate and another has a tiers anomaly, two warnings
        ''' appear and the summary reports 2 invoices.
        ''' </summary>
        Private Shared Function ValiderTiers(factures As FactureCollection, ignoredAnomalies As Bellemex.Process.AnomalieTiersSet) As Boolean

            If factures.Count = 0 Then
                UserMessage.MessageCritical("Erreur de validation des tiers", "Aucune facture n'est rattachée à cette demande.")
                Return False
            End If

            Dim msg As String
            Dim iErrorCount As Int32

            For Each f In factures

                ' An invalid invoice is counted and its tiers are not checked, so it produces one
                ' warning, never two.
                If Not f.Validate Then
                    msg = String.Format("La facture n°{0} n'est pas valide.", f.IdFacture)
                    UserMessage.MessageWarning(String.Format("Validation des tiers - Facture {0}", f.IdFacture), msg)
                    iErrorCount += 1
                    Continue For
                End If

                ' The anomalies in ignoredAnomalies are handed to the checker, which decides
                ' whether the tiers still fails.
                Dim opRslt = Bellemex.Process.TiersBelterexBellemexChecker.CheckTiers(f.Tiers, ignoredAnomalies)

                If Not opRslt.Passed Then
                    UserMessage.MessageWarning(String.Format("Validation des tiers - {0}", opRslt.FormattedNumeroTiers), opRslt.UserMessage)
                    iErrorCount += 1
                End If

            Next

            If iErrorCount = 0 Then Return True

            msg = String.Format("La validation des tiers des factures de cette demande a échoué car, pour {0} facture(s), le tiers présente des anomalies empêchant l'intégration correcte des factures dans BELLEMEX.", iErrorCount)
            UserMessage.MessageCritical("Erreur de validation des tiers", msg)

            Return False

        End Function

        ''' <summary>
        ''' Builds the three files in a temp_zip subfolder of the destination, zips them, then
        ''' removes the temp files and folder. zipPath stays empty when the CSV fails, and that is
        ''' what turns the result into Nothing at the end.
        ''' </summary>
        Private Shared Function InternalExporterBellemex(lotExport As IExportableFacturation, sDestinationPath As String) As ExportFactureResult

            Dim tempDir = String.Concat(sDestinationPath, "\temp_zip")
            ' CreateDirectory leaves an existing folder as it is, so a temp_zip left from an
            ' earlier run is reused.
            IO.Directory.CreateDirectory(tempDir)

            Dim dtExportTime = Date.Now
            ' The CSV name carries the export time down to the second as 14 digits, while the
            ' Excel and PDF names come from the lot label.
            Dim factureFile As New IO.FileInfo(String.Concat(tempDir, "\FACTEXT_", dtExportTime.ToString("yyyyMMddHHmmss"), ".csv"))
            Dim xlsFacture As New IO.FileInfo(String.Concat(tempDir, String.Format("\Liste factures {0}.xls", lotExport.LibelleCompletLot)))
            Dim pdfListing As New IO.FileInfo(String.Concat(tempDir, String.Format("\{0}.pdf", lotExport.LibelleCompletLot)))

            Dim zipPath As String

            ' When the CSV cannot be written, no Excel file, PDF or zip is produced, but the
            ' cleanup below still runs.
            If Not ExporterFichierFacture(lotExport, factureFile.FullName) Then
                zipPath = String.Empty
                UserMessage.MessageCritical("Erreur dans l'extraction du fichier BELLEMEX", "L'export vers BELLEMEX va s'arrêter car une erreur s'est produite dans le traitement.")

            Else

                ' A new PrinterSettings gives the default printer's name, which the report classes
                ' take as a parameter even though their output here goes to PDF.
                Dim pSet As New Drawing.Printing.PrinterSettings

                ' Any lot type other than DemandeFacturation is cast to Bordereau. If the object
                ' is not a Bordereau, CType throws InvalidCastException, which reaches the catch
                ' in ExporterBellemex.
                If lotExport.TypeBaseLot = TypeLotExportFacturation.DemandeFacturation Then

                    Dim dem = CType(lotExport, DemandeFacturation)

                    Dim xls As New DemFactListeComptaVersXls(xlsFacture.FullName, dem)
                    xls.CreateFile()

                    ' Using disposes the report once the PDF is written; the Bordereau branch
                    ' passes the same arguments to its own report.
                    Using etmp As New Editions.Etats.ListeDemandeFacturation(dem, pSet.PrinterName, 1, "O", False)
                        etmp.ImprimerPdf(pdfListing.FullName)
                    End Using

                Else

                    Dim bordereau = CType(lotExport, Bordereau)

                    Dim xls As New BordereauListeComptaVersXls(xlsFacture.FullName, bordereau)
                    xls.CreateFile()

                    Using btmp As New Editions.Etats.BordereauEtat(bordereau, pSet.PrinterName, 1, "O", False)
                        btmp.ImprimerPdf(pdfListing.FullName)
                    End Using

                End If

                ' A DemandeFacturation gives 'Edition de titres - <label>.zip'; any other lot
                ' gives 'Bordereau <type> - <label>.zip'.
                zipPath = If(lotExport.TypeBaseLot = TypeLotExportFacturation.DemandeFacturation,
                             String.Concat(sDestinationPath, "\Edition de titres - ", lotExport.LibelleCompletLot, ".zip"),
                             String.Concat(sDestinationPath, String.Format("\Bordereau {0} - {1}.zip", lotExport.LibelleTypeLot, lotExport.LibelleCompletLot))
                             )
                ' ZipFile.Open in Create mode fails on an existing file, so a zip of the same name
                ' from an earlier export is deleted and replaced.
                If IO.File.Exists(zipPath) Then IO.File.Delete(zipPath)

                Using zip As IO.Compression.ZipArchive = IO.Compression.ZipFile.Open(zipPath, IO.Compression.ZipArchiveMode.Create)
                    ' Each file is added only if it exists, under its bare name so the zip has no
                    ' folders; a file that was not produced is simply left out.
                    If factureFile.Exists Then zip.CreateEntryFromFile(factureFile.FullName, factureFile.Name)
                    If xlsFacture.Exists Then zip.CreateEntryFromFile(xlsFacture.FullName, xlsFacture.Name)
                    If pdfListing.Exists Then zip.CreateEntryFromFile(pdfListing.FullName, pdfListing.Name)
                End Using

                UserMessage.MessageInformation("Fin d'extraction de fichier BELLEMEX", "L'extraction du fichier BELLEMEX s'est terminée avec succès.{0}Le fichier '{1}' a été créé.",
                                               Environment.NewLine, zipPath)
            End If

            ' Temp files are removed whether the export succeeded or not, and the recursive folder
            ' delete also clears anything else left in temp_zip.
            If factureFile.Exists Then factureFile.Delete()
            If xlsFacture.Exists Then xlsFacture.Delete()
            If pdfListing.Exists Then pdfListing.Delete()
            If IO.Directory.Exists(tempDir) Then IO.Directory.Delete(tempDir, True)

            If String.IsNullOrEmpty(zipPath) Then Return Nothing
            ' The result carries only the zip file; its second argument is always Nothing here.
            Return New ExportFactureResult(New IO.FileInfo(zipPath), Nothing)

        End Function

        ''' <summary>
        ''' pCvo is only loaded when the lot has CVO and stays Nothing otherwise. Exceptions from
        ''' GetTitreCommande are not caught here and surface in ExporterBellemex.
        ''' </summary>
        Private Shared Function ExporterFichierFacture(lotExport As IExportableFacturation, factureFileName As String) As Boolean

            Dim pCvo As ParamCvo = Nothing
            ' The parameters are loaded only for CVO lots, and a failure to load them is reported
            ' and stops the export before any file is opened.
            If lotExport.HasCvo Then
                Try
                    pCvo = ParamCvo.NewInstance
                Catch ex As Exception
                    UserMessage.MessageCritical("Erreur dans l'extraction du fichier BELLEMEX", "L'export des factures n'a pas pu se faire suite à une erreur dans la récupération des paramètres généraux pour la C.I.E. Cette erreur est :" & Environment.NewLine & Environment.NewLine & "{0}", ex.Message)
                    Return False
                End Try
            End If

            Dim factures = lotExport.FacturesLot
            ' The title is built once per lot and cleaned of separators and line breaks so that it
            ' fits in one CSV field.
            Dim titreCommande = NettoyerChampCsv(GetTitreCommande(lotExport))

            ' A title over 50 characters is offered to the user cut by Left(50); answering No
            ' aborts the CSV and therefore the whole export.
            If titreCommande.Length > 50 Then
                Dim newTitre = titreCommande.Left(50)
                If UserMessage.MessageQuestion(MessageQuestionType.YesNo, "Titre de commande trop long",
                                               "Le titre généré pour les commandes de ce lot est supérieur à 50 caractères et va être tronqué dans Bellemex en :" & Environment.NewLine & Environment.NewLine &
                                               "'{0}'" & Environment.NewLine & Environment.NewLine &
                                               "Pour remédier à ça, il faudrait réduire la taille du titre de ce lot." & Environment.NewLine & Environment.NewLine &
                                               "Voulez-vous continuer quand même l'export avec ce titre tronqué ?",
                                               newTitre) = UserMessageResponse.Yes Then
                    titreCommande = newTitre
                Else
                    Return False
                End If
            End If

            Try
                ' Writes UTF-8 without a byte order mark and throws on characters it cannot
                ' encode; that EncoderFallbackException is an ArgumentException, so the catch
                ' below reports it.
                Dim enc As New Text.UTF8Encoding(False, True)

                ' With no invoices, no file is created and the method still returns True, so the
                ' zip then has no CSV.
                If factures.Count > 0 Then

                    ' Articles of all invoices are flattened so that they can be sorted across
                    ' invoice boundaries.
                    Dim lAllArticles As New List(Of Article)

                    For Each fact In factures
                        For Each art In fact.Articles
                            lAllArticles.Add(art)
                        Next
                    Next

                    Using strW As New IO.StreamWriter(factureFileName, False, enc)

                        Dim first_line As Boolean = True

                        Dim idFact As Int32 = 0
                        Dim fact As Facture = Nothing

                        ' Sorts by RDO key, then by article id; for example, keys A, A, B with ids
                        ' 7, 3, 5 come out as A-3, A-7, B-5.
                        For Each art In lAllArticles.OrderBy(Function(a1) a1.BellemexCleRdo).ThenBy(Function(a2) a2.IdArticle)

                            ' The invoice is loaded again only when the invoice code differs from
                            ' the previous article's, so consecutive articles of one invoice share
                            ' one loaded object. idFact starts at 0, so the first article triggers
                            ' a load unless its code is 0.
                            If art.CodeFacture <> idFact Then
                                fact = Facture.Load(art.CodeFacture)
                                idFact = art.CodeFacture
                            End If

                            ' Tag marks the loaded invoice once its ATM mention lines are written,
                            ' so they appear once per loaded invoice, not once per CVO article.
                            ' With Entete they come just before the first CVO article line of that
                            ' invoice.
                            If art.HasCvo And fact.Tag Is Nothing Then
                                If pCvo.HasMentionAtm And pCvo.MentionAtmPlace = TypeLigneExportBellemex.Entete Then
                                    Try
                                        first_line = WriteToStream(strW, first_line, GetLignes_MentionsATM(art, fact, titreCommande, pCvo))
                                    Catch ex As Exception
                                        UserMessage.MessageCritical("Erreur dans l'extraction du fichier BELLEMEX", "L'export des factures pour le tiers <{0}> n'a pas pu se faire suite à une erreur dans la génération de la ligne d'article. Cette erreur est :" & Environment.NewLine & Environment.NewLine & "{1}", fact.Tiers.NumeroTiers, ex.Message)
                                        Return False
                                    End Try
                                    ' Any non-Nothing Tag blocks a repeat; the text itself is only
                                    ' a marker.
                                    fact.Tag = "Commentaire CIE OK"
                                End If
                            End If

                            Try
                                ' WriteToStream returns the updated first-line flag, and that flag
                                ' has to be passed through every write so that only the first line
                                ' written has no leading line break.
                                first_line = WriteToStream(strW, first_line, GetLigneArticle(lotExport, fact, art, titreCommande, pCvo))
                            Catch ex As Exception
                                UserMessage.MessageCritical("Erreur dans l'extraction du fichier BELLEMEX", "L'export des factures pour le tiers <{0}> n'a pas pu se faire suite à une erreur dans la génération de la ligne d'article. Cette erreur est :" & Environment.NewLine & Environment.NewLine & "{1}", fact.Tiers.NumeroTiers, ex.Message)
                                Return False
                            End Try

                            ' With Pied, the mention lines come right after the first CVO article
                            ' line of the invoice, not after the invoice's last line.
                            If art.HasCvo And fact.Tag Is Nothing Then
                                If pCvo.HasMentionAtm And pCvo.MentionAtmPlace = TypeLigneExportBellemex.Pied Then
                                    Try
                                        first_line = WriteToStream(strW, first_line, GetLignes_MentionsATM(art, fact, titreCommande, pCvo))
                                    Catch ex As Exception
                                        UserMessage.MessageCritical("Erreur dans l'extraction du fichier BELLEMEX", "L'export des factures pour le tiers <{0}> n'a pas pu se faire suite à une erreur dans la génération de la ligne d'article. Cette erreur est :" & Environment.NewLine & Environment.NewLine & "{1}", fact.Tiers.NumeroTiers, ex.Message)
                                        Return False
                                    End Try
                                    fact.Tag = "Commentaire CIE OK"
                                End If
                            End If

                        Next

                        strW.Flush()
                    End Using

                End If

            Catch ioEx As IO.IOException
                ' Only IO and argument errors are handled here, because exceptions from the line
                ' builders are already caught around each write.
                UserMessage.MessageException(ioEx)
                Return False
            Catch agrEx As ArgumentException
                UserMessage.MessageException(agrEx)
                Return False
            End Try

            Return True

        End Function

        ''' <summary>
        ''' Builds one article line of fields that each end with ';', numbered in the trailing
        ''' comments, so the line itself ends with a separator. Each required setting is checked
        ''' just before the field that uses it, so the first missing one stops the line.
        ''' </summary>
        Private Shared Function GetLigneArticle(lotExport As IExportableFacturation, fact As Facture, art As Article, titreCommande As String, pCvo As ParamCvo) As String

            If fact Is Nothing Then Throw New ArgumentNullException("fact")
            If art Is Nothing Then Throw New ArgumentNullException("art")
            ' Any missing BELLEMEX setting throws InvalidOperationException with an invoice/article
            ' prefix. The caller shows it and aborts the whole file.
            If String.IsNullOrEmpty(titreCommande) Then Throw New ArgumentNullException("titreCommande")
            If fact.HasCvo And pCvo Is Nothing Then Throw New ArgumentNullException("pCvo")

            Dim errMsgPrefix = String.Format("Facture n°{0} - Article n°{1} : ", fact.IdFacture, art.IdArticle)
            Dim s As New Text.StringBuilder

            Dim ta = art.TarifArticle
            ' Observations are cleaned, then split by SplitComment with limits 50 and 3 into a
            ' queue that fields 23 to 25 consume in order. Fewer pieces leave the later fields
            ' empty.
            Dim quCommentaires = SplitComment(NettoyerChampCsv(art.Observations), 50, 3, " "c)
            Dim tiers = fact.Tiers
            Dim org = fact.Organisme
            Dim compta = org.Comptabilite

            If String.IsNullOrEmpty(art.BellemexCleRdo) Then Throw New InvalidOperationException(String.Concat(errMsgPrefix, "Pour cette facture, aucune clé RDO pour Bellemex n'a été initialisée préalablement."))
            s.Append(art.BellemexCleRdo) : s.Append(";") '1

            If String.IsNullOrEmpty(org.IdentifiantChambreBellemex) Then Throw New InvalidOperationException(String.Concat(errMsgPrefix, String.Format("Pour l'organisme '{0}', aucun identifiant chambre BELLEMEX n'est paramétré.", org.IdOrganisme)))
            s.Append(org.IdentifiantChambreBellemex) : s.Append(";") '2

            ' AR marks an article line; comment lines put CE or CP in this same field.
            s.Append("AR") : s.Append(";") '3

            ' The tiers identifier goes in field 4 for a BELLEMEX company, or in field 5 with
            ' spaces removed for a cheptel. For any other tiers type both stay empty, but their
            ' separators are still written.
            If tiers.NumeroTiers.TypeTiers = TypeTiersEnum.EntrepriseBellemex Then s.Append(tiers.NumeroTiers.IdentifiantTiersFormatted) '4
            s.Append(";") '4bis

            If tiers.NumeroTiers.TypeTiers = TypeTiersEnum.Cheptel Then s.Append(tiers.NumeroTiers.IdentifiantTiersFormatted.Replace(" ", "")) '5
            s.Append(";") '5BIS

            s.Append(";")  '6

            s.Append(";")  '7

            s.Append(";")  '8

            s.Append(";")  '9

            s.Append(titreCommande) : s.Append(";") '10

            ' Both date fields use the invoice creation date in the current culture's short date
            ' format.
            s.Append(fact.DateCreation.ToShortDateString) : s.Append(";") '11

            s.Append(fact.DateCreation.ToShortDateString) : s.Append(";") '12

            If String.IsNullOrEmpty(ta.Reference.CodeExterne) Then Throw New InvalidOperationException(String.Concat(errMsgPrefix, String.Format("Pour le tarif '{0} - {1}', aucun code produit externe n'est paramétré.", ta.IdTarifArticle, ta.Libelle)))
            s.Append(ta.Reference.CodeExterne) : s.Append(";") '13

            ' Quantity with two decimals, with any comma turned into a dot so the decimal mark is
            ' always a dot.
            s.Append(art.NombreElement.ToNumberInvariantStringWithoutThousandSeparator(2).Replace(",", ".")) : s.Append(";") '14

            ' The parameter is read again for every article line. The unit price, with three
            ' decimals, is written only for an old tarif or when this parameter is set; otherwise
            ' field 15 stays empty.
            Dim fillPrixHT = RefParamDivers.GetBooleanParam("EXP_OCT_FILL_PX_HT")
            If ta.EstAncienTarif(lotExport.DateLotMuse, lotExport.AnneeComptable) Or fillPrixHT Then s.Append(ta.MontantUnitHT.ToNumberInvariantStringWithoutThousandSeparator(3).Replace(",", ".")) '15
            s.Append(";") '15BIS

            s.Append(";") '16

            ' Invoices with CVO are attributed to the generic CIE user from the general
            ' parameters. Others use the BELLEMEX user recorded on the invoice.
            If fact.HasCvo Then
                If String.IsNullOrEmpty(pCvo.UserFactCie) Then Throw New InvalidOperationException(String.Concat(errMsgPrefix, "Pour cette facture avec CIE, l'utilisateur générique pour la CIE n'a été défini dans les paramètres généraux."))
                s.Append(pCvo.UserFactCie)
            Else
                If String.IsNullOrEmpty(fact.BellemexUserCreation) Then Throw New InvalidOperationException(String.Concat(errMsgPrefix, "Pour cette facture, aucun utilisateur Bellemex n'a été initialisé préalablement en tant que créateur et valideur du devis."))
                s.Append(fact.BellemexUserCreation)
            End If
            s.Append(";") '17

            s.Append(";") '18 N° de devis

            If String.IsNullOrEmpty(org.ServiceBellemex) Then Throw New InvalidOperationException(String.Concat(errMsgPrefix, String.Format("Pour l'organisme '{0}', aucun code service BELLEMEX n'est paramétré.", org.IdOrganisme)))
            s.Append(org.ServiceBellemex) : s.Append(";") '19

            s.Append(";") '20 Libellé n°1 (pour les commentaires)

            s.Append(";") '21

            s.Append(";") '22

            If quCommentaires.Count > 0 Then s.Append(quCommentaires.Dequeue()) '23
            s.Append(";") '23BIS

            If quCommentaires.Count > 0 Then s.Append(quCommentaires.Dequeue()) '24
            s.Append(";") '24BIS

            If quCommentaires.Count > 0 Then s.Append(quCommentaires.Dequeue()) '25
            s.Append(";") '25BIS

            s.Append(";") '26

            s.Append(";") '27

            s.Append(";") '28 Devis à valider ?

            s.Append(";") '29 CODE INITIATEUR POUR PHOENIX

            s.Append(";") '30

            s.Append(";") '31

            s.Append(";") '32

            s.Append(";") '33

            s.Append(";") '34

            s.Append(";") '35

            s.Append(";") '36

            s.Append(";") '37

            s.Append(";") '38

            s.Append(";") '39

            s.Append(";") '40

            s.Append(";") '41

            s.Append(";") '42

            s.Append(";") '43

            s.Append(";") '44

            s.Append(";") '45

            s.Append(";") '46

            s.Append(";") '47

            s.Append(";") '48 CARTE SPECIALE

            Return s.ToString

        End Function

        ''' <summary>
        ''' Builds one comment line with the same leading fields as an article line, but with CE or
        ''' CP in field 3 and no dates, product, quantity or price. The comment text goes in the
        ''' field marked 22, and the line stops after field 43.
        ''' </summary>
        Private Shared Function GetLigneCommentaireFacture(art As Article, fact As Facture, titreCommande As String, type As TypeLigneExportBellemex, commentaire As String, pCvo As ParamCvo) As String

            If fact Is Nothing Then Throw New ArgumentNullException("fact")
            If String.IsNullOrEmpty(commentaire) Then Throw New ArgumentNullException("commentaire")
            ' Here the article's HasCvo decides whether the CIE user and therefore pCvo are
            ' needed.
            If art.HasCvo And pCvo Is Nothing Then Throw New ArgumentNullException("pCvo")

            Dim errMsgPrefix = String.Format("Facture n°{0} : ", fact.IdFacture)

            ' A mention longer than 50 characters fails the whole CSV through the caller's catch;
            ' it is refused, never truncated.
            If commentaire.Length > 50 Then Throw New InvalidOperationException(String.Concat(errMsgPrefix, String.Format("Le commentaire [ '{0}' ] a une longeur de {1} caractères, ce qui dépasse la limite fixée à 50 caratères maximum. Veuillez corriger ce commentaire.", commentaire, commentaire.Length)))

            Dim tiers = fact.Tiers
            Dim org = fact.Organisme
            Dim compta = org.Comptabilite

            Dim s As New Text.StringBuilder

            If String.IsNullOrEmpty(art.BellemexCleRdo) Then Throw New InvalidOperationException(String.Concat(errMsgPrefix, "Pour cette facture, aucune clé RDO pour Bellemex n'a été initialisée préalablement."))
            s.Append(art.BellemexCleRdo) : s.Append(";") '1

            If String.IsNullOrEmpty(org.IdentifiantChambreBellemex) Then Throw New InvalidOperationException(String.Concat(errMsgPrefix, String.Format("Pour l'organisme '{0}', aucun identifiant chambre BELLEMEX n'est paramétré.", org.IdOrganisme)))
            s.Append(org.IdentifiantChambreBellemex) : s.Append(";") '2

            ' The line kind becomes field 3; Article and any unknown value are rejected, since
            ' article lines come only from GetLigneArticle.
            Select Case type
                Case TypeLigneExportBellemex.Entete
                    s.Append("CE")
                Case TypeLigneExportBellemex.Pied
                    s.Append("CP")
                Case TypeLigneExportBellemex.Article
                    Throw New InvalidOperationException("Un type de ligne d'export 'Article' n'est pas valide pour la fonction GetLigneCommentaireFacture()")
                Case Else
                    Throw New InvalidOperationException(String.Format("Un type de ligne d'export '{0}' n'est pas valide pour la fonction GetLigneCommentaireFacture()", [Enum].GetName(GetType(TypeLigneExportBellemex), type)))
            End Select
            s.Append(";") '3

            If tiers.NumeroTiers.TypeTiers = TypeTiersEnum.EntrepriseBellemex Then s.Append(tiers.NumeroTiers.IdentifiantTiersFormatted) '4
            s.Append(";") '4bis

            If tiers.NumeroTiers.TypeTiers = TypeTiersEnum.Cheptel Then s.Append(tiers.NumeroTiers.IdentifiantTiersFormatted.Replace(" ", "")) '5
            s.Append(";") '5BIS

            s.Append(";")  '6

            s.Append(";")  '7

            s.Append(";")  '8

            s.Append(";")  '9

            s.Append(titreCommande) : s.Append(";") '10

            s.Append(";")  '11

            s.Append(";")  '12

            s.Append(";")  '13

            s.Append(";") '14

            s.Append(";") '15

            s.Append(";") '15BIS

            s.Append(";") '16

            If art.HasCvo Then
                If String.IsNullOrEmpty(pCvo.UserFactCie) Then Throw New InvalidOperationException(String.Concat(errMsgPrefix, "Pour cette facture avec CIE, l'utilisateur générique pour la CIE n'a été défini dans les paramètres généraux."))
                s.Append(pCvo.UserFactCie)
            Else
                If String.IsNullOrEmpty(fact.BellemexUserCreation) Then Throw New InvalidOperationException(String.Concat(errMsgPrefix, "Pour cette facture, aucun utilisateur Bellemex n'a été initialisé préalablement en tant que créateur et valideur du devis."))
                s.Append(fact.BellemexUserCreation)
            End If
            s.Append(";") '17

            s.Append(";") '18

            If String.IsNullOrEmpty(org.ServiceBellemex) Then Throw New InvalidOperationException(String.Concat(errMsgPrefix, String.Format("Pour l'organisme '{0}', aucun code service BELLEMEX n'est paramétré.", org.IdOrganisme)))
            s.Append(org.ServiceBellemex) : s.Append(";") '19

            s.Append(";") '20

            s.Append(";") '21

            s.Append(commentaire) : s.Append(";") '22 21

            s.Append(";") '23 22BIS

            s.Append(";") '24 23BIS

            s.Append(";") '25

            s.Append(";") '26

            s.Append(";") '27

            s.Append(";") '28

            s.Append(";") '29

            s.Append(";") '30

            s.Append(";") '31

            s.Append(";") '32

            s.Append(";") '33

            s.Append(";") '34

            s.Append(";") '35

            s.Append(";") '36

            s.Append(";") '37

            s.Append(";") '38

            s.Append(";") '39

            s.Append(";") '40

            s.Append(";") '41

            s.Append(";") '42

            s.Append(";") '43

            Return s.ToString

        End Function

        Private Shared Function GetLignes_MentionsATM(art As Article, fact As Facture, titreCommande As String, pCvo As ParamCvo) As String
            If art Is Nothing Then Throw New ArgumentNullException("art")
            If fact Is Nothing Then Throw New ArgumentNullException("fact")
            If pCvo Is Nothing Then Throw New ArgumentNullException("pCvo")

            If pCvo.HasMentionAtm = False Then Return String.Empty

            Dim errMsgPrefix = String.Format("Facture n°{0} : ", fact.IdFacture)

            'Récupération des textes des mentions légales si le param est positionné
            Dim s As New Text.StringBuilder
            Dim first As Boolean = True
            For i As Integer = 1 To pCvo.MentionAtmNbLigne
                If Not first Then s.Append(Environment.NewLine)
                ' Every mention line uses the configured place, so they are either all CE or all
                ' CP.
                s.Append(GetLigneCommentaireFacture(art, fact, titreCommande, pCvo.MentionAtmPlace, pCvo.MentionAtm(i), pCvo))
                first = False
            Next

            Return s.ToString
        End Function

        ''' <summary>
        ''' Joins the organisme's service prefix, the lot's BELLEMEX prefix and the lot title with
        ''' underscores, and both prefixes are required. For example, two 3-character prefixes and a
        ''' 45-character title give 3 + 1 + 3 + 1 + 45 = 53 characters, which triggers the
        ''' 50-character prompt in ExporterFichierFacture.
        ''' </summary>
        Private Shared Function GetTitreCommande(lotExport As IExportableFacturation) As String

            Dim s As New Text.StringBuilder
            Dim org = lotExport.OrganismeLot
            Dim sPrefixeBellemex = lotExport.GivePrefixeBellemexLot

            If String.IsNullOrEmpty(org.PrefixeServiceBellemex) Then Throw New InvalidOperationException(String.Concat(lotExport.LibelleCompletLot, String.Format(" : Pour l'organisme '{0}', aucun prefixe de service BELLEMEX n'est paramétré.", org.IdOrganisme)))
            If String.IsNullOrEmpty(sPrefixeBellemex) Then Throw New InvalidOperationException(String.Concat(lotExport.LibelleCompletLot, " : Pour les factures de ce lot, aucun prefixe BELLEMEX n'a été trouvé au niveau de la catégorie de prestation."))

            s.Append(org.PrefixeServiceBellemex)
            s.Append("_"c)
            s.Append(sPrefixeBellemex)
            s.Append("_"c)
            s.Append(lotExport.Titre)

            Return s.ToString

        End Function

        ''' <summary>
        ''' Writes the text with a line break in front unless it is the first line written, and
        ''' returns the flag for the next call. Nothing or empty text writes nothing and returns the
        ''' flag unchanged, so a skipped line does not use up the first-line slot.
        ''' </summary>
        Private Shared Function WriteToStream(strW As IO.StreamWriter, isFirstLine As Boolean, text As String) As Boolean
            If strW Is Nothing Then Throw New ArgumentNullException("strW")

            If Not String.IsNullOrEmpty(text) Then
                ' The Else belongs to this single-line If: on the first write nothing precedes the
                ' text and the flag becomes False. Later writes put the break before their text,
                ' so the file never ends with a line break.
                If Not isFirstLine Then strW.Write(Environment.NewLine) Else isFirstLine = False
                strW.Write(text)
            End If

            Return isFirstLine
        End Function

        ''' <summary>
        ''' Replaces the field separator and line breaks by spaces, keeping the text length.
        ''' </summary>
        Private Shared Function NettoyerChampCsv(valeur As String) As String
            If valeur Is Nothing Then Return Nothing
            Return valeur.Replace(";"c, " "c).Replace(ControlChars.Cr, " "c).Replace(ControlChars.Lf, " "c)
        End Function

#End Region

    End Class

End Namespace
