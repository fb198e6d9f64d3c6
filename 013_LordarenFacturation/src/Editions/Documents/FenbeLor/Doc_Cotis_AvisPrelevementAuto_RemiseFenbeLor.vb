' Fills a Word template with a direct-debit notice for a contribution's invoice that carries a
' discount. The year given to the constructor chooses between a national layout (2013 and before)
' and a SEPA layout (later years). Description, OnLoadingDocuments and OnDocumentBeginWriteData
' all read that same year, so the label, the template file and the writer always agree. The chosen
' writer cancels the output when the invoice has no discount rate. Otherwise it fills named form
' fields, cuts the Articles and TVA tables back to one row, grows them to fit, and writes the rows
' and totals. OnDocumentResetWrittenData reuses the same table cleanup.
#Region "Imports"

Imports GallaTor.Extensions
Imports GallaTor.Objets.Editions
Imports Lordaren.Core.Editions
Imports Lordaren.Facturation.Objets
Imports GallaTor.Objets.References

#End Region

Namespace Editions.Documents.FenbeLor

''' <summary>
''' Sealed document type bound to Cotisation data. Every write starts from e.DataEntity.Facture, so
''' all printed values come from that invoice and its related objects.
''' </summary>
Friend NotInheritable Class Doc_Cotis_AvisPrelevementAuto_RemiseFenbeLor
    Inherits LordarenWordDocument(Of Cotisation)

#Region "Constructeur"

    ''' <summary>
    ''' The copy count goes straight to the base class. The year is checked before it is stored, so
    ''' _Annee is never Nothing once construction succeeds, and the later comparisons need no null
    ''' check.
    ''' </summary>
    Public Sub New(nombreExemplaires As Integer, annee As Annee)
        MyBase.New(nombreExemplaires)
        If annee Is Nothing Then Throw New ArgumentNullException(NameOf(annee))
        _Annee = annee

    End Sub

#End Region

    ''' <summary>
    ''' Set once in the constructor and only read afterwards. A year of 2013 selects the national
    ''' layout, while 2014 or any later year selects SEPA.
    ''' </summary>
    Private ReadOnly _Annee As Annee

#Region "BaseDocument - Infos"

    Public Overrides ReadOnly Property Description As String
        Get
            ' Uses the same threshold as the template and writer choices, so the label shown for
            ' the document matches the layout that will actually be produced.
            If _Annee <= 2013 Then
                Return "Avis de prélèvement Organisme Démo (avec remise)"
            Else
                Return "Avis de prélèvement SEPA Organisme Démo (avec remise)"
            End If
        End Get
    End Property

#End Region

#Region "Base - LoadingDocument"

    ''' <summary>
    ''' Lets the base class prepare the loading arguments first, then replaces the template path.
    ''' Because the assignment comes after the base call, this choice wins over any file name the
    ''' base set.
    ''' </summary>
    Protected Overrides Sub OnLoadingDocuments(e As LoadingDocumentsInteropEventArgs)
        ' Gestion Error
        If e Is Nothing Then Throw New ArgumentNullException(NameOf(e))
        MyBase.OnLoadingDocuments(e)

        ' Forcer Nom fichier modèle
        e.ModeleFileName = If(_Annee <= 2013,
            $"{ModeleDirectory}\Facturation\RALLADOR_Avis de prelevement Remise.doc",
            $"{ModeleDirectory}\Facturation\RALLADOR_Avis de prelevement Remise SEPA.doc")

    End Sub

#End Region

#Region "BaseDocument - Document"

    ''' <summary>
    ''' Delegates all writing to one of the two shared writers, chosen by the year, and marks the
    ''' event handled. A writer that finds nothing to print sets e.Cancel instead of writing fields.
    ''' </summary>
    Protected Overrides Sub OnDocumentBeginWriteData(e As DocumentWriteDataEventArgs(Of Cotisation, GallaTor.Office.Interop.WordDocument))

        ' Base.OnDocumentBeginWriteData
        MyBase.OnDocumentBeginWriteData(e)

        ' Same threshold as Description and OnLoadingDocuments. Changing it in only one place
        ' would pair a writer with a template whose field names it does not fill.
        If _Annee <= 2013 Then
            Write_PrelNational(e)
        Else
            Write_Sepa(e)
        End If

        ' return
        e.Handled = True

    End Sub

    ''' <summary>
    ''' Writes the national layout. The invoice totals are recalculated before anything is printed,
    ''' so every amount read below reflects the invoice's current articles.
    ''' </summary>
    Private Shared Sub Write_PrelNational(e As DocumentWriteDataEventArgs(Of Cotisation, GallaTor.Office.Interop.WordDocument))

        ' recup data
        Dim avis = e.DataEntity.Facture
        Dim prestation = avis.Prestation

        ' An invoice with a zero discount rate gets no notice: the document is cancelled and no
        ' field or table is written. Handled is still set at the end of the method.
        If avis.TauxRemiseFacture = 0 Then
            e.Cancel = True
        Else

            ' Numero tiers
            Dim numTiers As String = avis.Tiers.FormattedNumeroTiers

            ' Cheptel
            Dim cheptel As Elevage.Objets.Belterex.Cheptel = Nothing
            ' The herd object is only looked up when the third-party type says Cheptel. TryCast
            ' returns Nothing if the object is not really that class, and the address then falls
            ' back to the invoice itself.
            If avis.Tiers.NumeroTiers.TypeTiers = InterServices.Objets.TypeTiersEnum.Cheptel Then
                cheptel = TryCast(avis.Tiers, Elevage.Objets.Belterex.Cheptel)
            End If

            ' info cheptel/adresse
            Dim iAdr2 As GallaTor.Objets.Core.IAdresse = If(cheptel Is Nothing, avis, CType(cheptel, InterServices.Objets.Tiers).AdresseCourrier)
            ' trait montants
            avis.RecalculTotaux()

            ' maj date memopage
            Dim dateEdit = If(avis.EditionAvisPrelevement Is Nothing, DateTime.Now, avis.EditionAvisPrelevement.SuiviInitial.DateHeureEdition)

            ' Alimente le document
            With e.Document

                ' The edition date shown further down is the initial edition timestamp when the
                ' notice was already printed, otherwise the current time. A reprint therefore
                ' keeps its first date.
                .FormFieldSetValue("NumAvis", avis.LibelleNumeroOrdreComplet)
                ' The national layout prints the full title label in one field, whereas the SEPA
                ' writer splits the title number and its date into two fields.
                .FormFieldSetValue("NumTitre", avis.LibelleNumeroTitreComplet)
                Dim commande = avis.Commande
                ' An invoice without an order still fills the field, with " - ", so the template
                ' placeholder never remains in the output.
                If commande Is Nothing Then
                    .FormFieldSetValue("NumCommande", " - ")
                Else
                    .FormFieldSetValue("NumCommande", commande.LibelleNumeroCommandeComplet)
                End If
                .FormFieldSetValue("DtSaisie", avis.DateCreation.ToShortDateString())

                ' The recipient block uses the herd's mailing address when a herd was found. The
                ' billing block further down always uses the invoice's own address.
                .FormFieldSetValue("NomEleveur", iAdr2.Destinataire1)
                .FormFieldSetValue("Adresse", iAdr2.AdresseSeuleFormatted.ToPrintString)
                .FormFieldSetValue("CPVille", iAdr2.CodePostalCommune)

                .FormFieldSetValue("DtEdition", dateEdit.ToShortDateString())
                .FormFieldSetValue("NumTiers", numTiers)
                ' An empty code clears the field. Otherwise the code is wrapped in parentheses, so
                ' a code of 123 prints as (123).
                If String.IsNullOrEmpty(avis.Tiers.CodeBellemex) Then
                    .FormFieldSetValue("NumCompta", "")
                Else
                    .FormFieldSetValue("NumCompta", $"({avis.Tiers.CodeBellemex})")
                End If

                .FormFieldSetValue("NomEleveurFact", avis.Destinataire1)
                .FormFieldSetValue("AdresseFact", avis.AdresseSeuleFormatted.ToPrintString)
                .FormFieldSetValue("CPVilleFact", avis.CodePostalCommune)

                ' The year-month label is appended only when present. A service label P with month
                ' label M gives "P - M", and with no month label just "P".
                Dim s As String = If(String.IsNullOrEmpty(avis.LibelleAnneeMoisCL), prestation.LibellePrestationForPrint, prestation.LibellePrestationForPrint & " - " & avis.LibelleAnneeMoisCL)
                .FormFieldSetValue("TypeAvis", s)

                ' With the P2 format the rate is multiplied by 100 and shown with two decimals, so
                ' 0.05 prints as 5.00 with a percent sign. The same rate feeds the explanatory
                ' message on the next line.
                .FormFieldSetValue("Remise", "Remise {0:P2}".ToFormat(avis.TauxRemiseFacture))
                .FormFieldSetValue("MessageRemise", "Une remise de {0:P2} vous a été accordée sur cette prestation car vous avez choisi de payer par prélèvement automatique.".ToFormat(avis.TauxRemiseFacture))

                .FormFieldSetValue("DtEcheance", avis.DemandeFacturation.DateReglement.ToShortDateString())

                ' Without a direct-debit membership the bank field still receives a lone full
                ' stop, which keeps the sentence in the template closed.
                If avis.AdhesionPrelevement IsNot Nothing Then
                    .FormFieldSetValue("InfoBanque", avis.AdhesionPrelevement.NomBanque & " n° " & avis.AdhesionPrelevement.RibComplet & ".")
                Else
                    .FormFieldSetValue("InfoBanque", ".")
                End If

                ' Defaults to a single space so the field is always overwritten. The controller
                ' line appears only for the CLAIT category with a non-empty sector code that
                ' SecteurExists confirms before GetSecteur is called.
                s = " "
                If Not String.IsNullOrEmpty(avis.SecteurCL) AndAlso prestation IsNot Nothing AndAlso prestation.CodeCategorie = "CLAIT" Then
                    Dim sect As Elevage.Objets.Belterex.Secteur = Nothing
                    If Elevage.Objets.Belterex.Secteur.SecteurExists(avis.SecteurCL) Then sect = Elevage.Objets.Belterex.Secteur.GetSecteur(avis.SecteurCL)
                    If sect IsNot Nothing Then
                        s = "Votre contrôleur laitier : " & sect.NumeroSecteur & " - " & sect.NomControleur
                    End If
                End If
                .FormFieldSetValue("ControleurLaitier", s)

            End With

            ' nettoyage tableaux
            NettoyageTableaux(e.Document)

            ' ajout lignes tableaux
            With e.Document

                ' Cleanup has left exactly one data row (row 2) in each table, so adding Count - 1
                ' rows below it gives one row per item. For example, 4 articles add 3 rows,
                ' filling rows 2 to 5, while 0 or 1 articles add none.
                If avis.Articles.Count > 1 Then .TableauAjouterLignesDessous("Tableau_Articles", 2, avis.Articles.Count - 1)
                If avis.GroupesTva.Count > 1 Then .TableauAjouterLignesDessous("Tableau_TVA", 2, avis.GroupesTva.Count - 1)

            End With

            ' alimente Article
            Dim i As Integer = 0
            ' One quantity format is used for every row: N2 when the article collection reports
            ' decimal quantities, otherwise N0. This keeps the quantity column uniform.
            Dim formatQte = If(avis.Articles.NombreElementsContainsDecimales, "N2", "N0")
            ' Rows are addressed as 2 + i to match the data row kept by cleanup and the rows added
            ' above it. Columns 1 to 6 are quantity, label, unit gross, unit total, net HT and TVA
            ' code.
            For Each art As Facturation.Objets.Article In avis.Articles
                e.Document.TableauSetValeurCellule("Tableau_Articles", 2 + i, 1, art.NombreElement.ToCustomString(formatQte))
                ' Observations are never shown for CLAIT invoices. Otherwise, non-empty
                ' observations go on a second line of the label cell, in parentheses.
                If String.IsNullOrEmpty(art.Observations) = True Or avis.CodeCategoriePrestation = "CLAIT" Then
                    e.Document.TableauSetValeurCellule("Tableau_Articles", 2 + i, 2, art.TarifArticleLibelle)
                Else
                    e.Document.TableauSetValeurCellule("Tableau_Articles", 2 + i, 2, ("{0}" & vbLf & "({1})").ToFormatInvariant(art.TarifArticleLibelle, art.Observations))
                End If
                e.Document.TableauSetValeurCellule("Tableau_Articles", 2 + i, 3, art.MontantUnitBrutHT.ToCurrencyString(2))
                ' The unit total is printed with three decimals, while the other amounts in the
                ' row use two.
                e.Document.TableauSetValeurCellule("Tableau_Articles", 2 + i, 4, art.MontantUnitTotalHT.ToCurrencyString(3))
                e.Document.TableauSetValeurCellule("Tableau_Articles", 2 + i, 5, art.Net.HT.ToCurrencyString(2))
                e.Document.TableauSetValeurCellule("Tableau_Articles", 2 + i, 6, art.TarifArticleCodeTva)
                i += 1
            Next

            ' alimente Groupes TVA
            Dim listGroupeTVA As New List(Of GroupeTva)
            ' TVA groups are kept keyed by integer. Their values are copied into a list and sorted
            ' with GroupeTva's own comparison, so the printed order does not depend on the
            ' enumeration order of the keyed collection.
            For Each grpTVA As KeyValuePair(Of Integer, GroupeTva) In avis.GroupesTva
                listGroupeTVA.Add(grpTVA.Value)
            Next
            listGroupeTVA.Sort()
            i = 0
            For Each grpTVA As Facturation.Objets.GroupeTva In listGroupeTVA
                e.Document.TableauSetValeurCellule("Tableau_TVA", 2 + i, 1, grpTVA.CodeTva)
                e.Document.TableauSetValeurCellule("Tableau_TVA", 2 + i, 2, grpTVA.TotalHT.ToCurrencyString(2))
                e.Document.TableauSetValeurCellule("Tableau_TVA", 2 + i, 3, grpTVA.TauxTva.ToPourcentString(2))
                e.Document.TableauSetValeurCellule("Tableau_TVA", 2 + i, 4, grpTVA.TotalTva.ToCurrencyString(2))
                i += 1
            Next

            ' Totaux
            e.Document.TableauSetValeurCellule("Tableau_Total", 1, 2, avis.Net.HT.ToCurrencyString(2))
            ' The totals table holds one amount per row in column 2: HT in row 1, TVA in row 2 and
            ' TTC in row 3. Cleanup clears this column before each write.
            e.Document.TableauSetValeurCellule("Tableau_Total", 2, 2, avis.Net.Tva.ToCurrencyString(2))
            e.Document.TableauSetValeurCellule("Tableau_Total", 3, 2, avis.Net.Ttc.ToCurrencyString(2))

            ' Explications ATM
            Dim withAtm As Boolean = False
            ' A single article with CVO is enough to print the mention block, so the loop stops at
            ' the first one it finds.
            For Each a In avis.Articles
                If a.HasCvo = True Then withAtm = True : Exit For
            Next

            ' All four mention fields are written in both branches, and blanked when no article
            ' has CVO. A reused template therefore never keeps mention text from a previous
            ' invoice.
            If withAtm = True Then
                ' The title shows the invoice's own year in four-digit notation, not the year
                ' passed to the constructor.
                e.Document.FormFieldSetValue("MentionATM_Titre", "CVO EQUARISSAGE ATM {0} :".ToFormatInvariant(avis.Annee.Notation4Chiffres))
                e.Document.FormFieldSetValue("MentionATM_1", "Facturé au nom et pour le compte de l’ATM Ruminants, sise Tour Mattei – 207 Rue de Bercy – 75012 PARIS.")
                e.Document.FormFieldSetValue("MentionATM_2", "N° TVA ATM Ruminants : FR41798936274.")
                e.Document.FormFieldSetValue("MentionATM_3", "Option pour les débits autorisant les éleveurs à déduire la TVA.")
            Else
                e.Document.FormFieldSetValue("MentionATM_Titre", String.Empty)
                e.Document.FormFieldSetValue("MentionATM_1", String.Empty)
                e.Document.FormFieldSetValue("MentionATM_2", String.Empty)
                e.Document.FormFieldSetValue("MentionATM_3", String.Empty)
            End If

        End If

        ' return
        e.Handled = True

    End Sub

    ''' <summary>
    ''' Writes the SEPA layout. It follows the same steps as the national writer, but also needs the
    ''' invoice's SEPA data, which supplies the mandate reference and the bank details.
    ''' </summary>
    Private Shared Sub Write_Sepa(e As DocumentWriteDataEventArgs(Of Cotisation, GallaTor.Office.Interop.WordDocument))

        ' recup data
        Dim avis = e.DataEntity.Facture
        Dim prestation = avis.Prestation

        Dim sepa = avis.Sepa

        ' The notice is cancelled when there is no discount, or when the SEPA data is missing. The
        ' fields written below read the SEPA data without any further check.
        If avis.TauxRemiseFacture = 0 Then
            e.Cancel = True
        ElseIf sepa Is Nothing Then
            e.Cancel = True
        Else

            ' Numero tiers
            Dim numTiers As String = avis.Tiers.FormattedNumeroTiers

            ' Cheptel
            Dim cheptel As Elevage.Objets.Belterex.Cheptel = Nothing
            If avis.Tiers.NumeroTiers.TypeTiers = InterServices.Objets.TypeTiersEnum.Cheptel Then
                cheptel = TryCast(avis.Tiers, Elevage.Objets.Belterex.Cheptel)
            End If

            ' info cheptel/adresse
            Dim iAdr2 As GallaTor.Objets.Core.IAdresse = If(cheptel Is Nothing, avis, CType(cheptel, InterServices.Objets.Tiers).AdresseCourrier)
            ' trait montants
            avis.RecalculTotaux()

            ' maj date memopage
            Dim dateEdit = If(avis.EditionAvisPrelevement Is Nothing, DateTime.Now, avis.EditionAvisPrelevement.SuiviInitial.DateHeureEdition)

            ' Alimente le document
            With e.Document

                .FormFieldSetValue("NumAvis", avis.LibelleNumeroOrdreComplet)
                ' The title number and its date go into two separate fields here, unlike the
                ' single full label used by the national layout.
                .FormFieldSetValue("NumTitre", avis.LibelleNumeroTitre)
                .FormFieldSetValue("DtTitre", avis.LibelleDateTitre)
                Dim commande = avis.Commande
                If commande Is Nothing Then
                    .FormFieldSetValue("NumCommande", " - ")
                Else
                    .FormFieldSetValue("NumCommande", commande.LibelleNumeroCommandeComplet)
                End If
                .FormFieldSetValue("DtSaisie", avis.DateCreation.ToShortDateString())

                ' The unique mandate reference comes from the invoice's SEPA data.
                .FormFieldSetValue("NumRUM", sepa.ReferenceUniqueMandat)

                .FormFieldSetValue("NomEleveur", iAdr2.Destinataire1)
                .FormFieldSetValue("Adresse", iAdr2.AdresseSeuleFormatted.ToPrintString)
                .FormFieldSetValue("CPVille", iAdr2.CodePostalCommune)

                .FormFieldSetValue("DtEdition", dateEdit.ToShortDateString())
                .FormFieldSetValue("NumTiers", numTiers)
                If String.IsNullOrEmpty(avis.Tiers.CodeBellemex) Then
                    ' This template names the field NumOctave, but it receives the same
                    ' parenthesized code as NumCompta in the national layout.
                    .FormFieldSetValue("NumOctave", "")
                Else
                    .FormFieldSetValue("NumOctave", $"({avis.Tiers.CodeBellemex})")
                End If

                .FormFieldSetValue("NomEleveurFact", avis.Destinataire1)
                .FormFieldSetValue("AdresseFact", avis.AdresseSeuleFormatted.ToPrintString)
                .FormFieldSetValue("CPVilleFact", avis.CodePostalCommune)

                Dim s As String = If(String.IsNullOrEmpty(avis.LibelleAnneeMoisCL), prestation.LibellePrestationForPrint, prestation.LibellePrestationForPrint & " - " & avis.LibelleAnneeMoisCL)
                .FormFieldSetValue("TypeAvis", s)

                .FormFieldSetValue("Remise", "Remise {0:P2}".ToFormat(avis.TauxRemiseFacture))
                .FormFieldSetValue("MessageRemise", "Une remise de {0:P2} vous a été accordée sur cette prestation car vous avez choisi de payer par prélèvement automatique.".ToFormat(avis.TauxRemiseFacture))

                .FormFieldSetValue("DtEcheance", avis.DemandeFacturation.DateReglement.ToShortDateString())

                ' Bank details are always printed here, in the form "name IBAN : iban - BIC :
                ' bic.", because this branch is only reached when the SEPA data exists.
                .FormFieldSetValue("InfoBanque", sepa.NomBanque & " IBAN : " & sepa.Iban & " - BIC : " & sepa.Bic & ".")

                s = " "
                ' Same controller lookup as the national writer: CLAIT category only, and only
                ' when the sector is confirmed to exist.
                If Not String.IsNullOrEmpty(avis.SecteurCL) AndAlso prestation IsNot Nothing AndAlso prestation.CodeCategorie = "CLAIT" Then
                    Dim sect As Elevage.Objets.Belterex.Secteur = Nothing
                    If Elevage.Objets.Belterex.Secteur.SecteurExists(avis.SecteurCL) Then sect = Elevage.Objets.Belterex.Secteur.GetSecteur(avis.SecteurCL)
                    If sect IsNot Nothing Then
                        s = "Votre contrôleur laitier : " & sect.NumeroSecteur & " - " & sect.NomControleur
                    End If
                End If
                .FormFieldSetValue("ControleurLaitier", s)

            End With

            ' nettoyage tableaux
            NettoyageTableaux(e.Document)

            ' ajout lignes tableaux
            With e.Document

                ' Sized the same way as in the national writer. Cleanup ran just before, so only
                ' Count - 1 rows are added below row 2.
                If avis.Articles.Count > 1 Then .TableauAjouterLignesDessous("Tableau_Articles", 2, avis.Articles.Count - 1)
                If avis.GroupesTva.Count > 1 Then .TableauAjouterLignesDessous("Tableau_TVA", 2, avis.GroupesTva.Count - 1)

            End With

            ' alimente Article
            Dim i As Integer = 0
            ' The quantity format, the row indexing and the observation rule below all match the
            ' national writer. A change to one writer should be made in both.
            Dim formatQte = If(avis.Articles.NombreElementsContainsDecimales, "N2", "N0")
            For Each art As Facturation.Objets.Article In avis.Articles
                e.Document.TableauSetValeurCellule("Tableau_Articles", 2 + i, 1, art.NombreElement.ToCustomString(formatQte))
                If String.IsNullOrEmpty(art.Observations) = True Or avis.CodeCategoriePrestation = "CLAIT" Then
                    e.Document.TableauSetValeurCellule("Tableau_Articles", 2 + i, 2, art.TarifArticleLibelle)
                Else
                    e.Document.TableauSetValeurCellule("Tableau_Articles", 2 + i, 2, ("{0}" & vbLf & "({1})").ToFormatInvariant(art.TarifArticleLibelle, art.Observations))
                End If
                e.Document.TableauSetValeurCellule("Tableau_Articles", 2 + i, 3, art.MontantUnitBrutHT.ToCurrencyString(2))
                e.Document.TableauSetValeurCellule("Tableau_Articles", 2 + i, 4, art.MontantUnitTotalHT.ToCurrencyString(3))
                e.Document.TableauSetValeurCellule("Tableau_Articles", 2 + i, 5, art.Net.HT.ToCurrencyString(2))
                e.Document.TableauSetValeurCellule("Tableau_Articles", 2 + i, 6, art.TarifArticleCodeTva)
                i += 1
            Next

            ' alimente Groupes TVA
            Dim listGroupeTVA As New List(Of GroupeTva)
            ' TVA groups are copied and sorted before printing, exactly as in the national writer.
            For Each grpTVA As KeyValuePair(Of Integer, GroupeTva) In avis.GroupesTva
                listGroupeTVA.Add(grpTVA.Value)
            Next
            listGroupeTVA.Sort()
            i = 0
            For Each grpTVA As Facturation.Objets.GroupeTva In listGroupeTVA
                e.Document.TableauSetValeurCellule("Tableau_TVA", 2 + i, 1, grpTVA.CodeTva)
                e.Document.TableauSetValeurCellule("Tableau_TVA", 2 + i, 2, grpTVA.TotalHT.ToCurrencyString(2))
                e.Document.TableauSetValeurCellule("Tableau_TVA", 2 + i, 3, grpTVA.TauxTva.ToPourcentString(2))
                e.Document.TableauSetValeurCellule("Tableau_TVA", 2 + i, 4, grpTVA.TotalTva.ToCurrencyString(2))
                i += 1
            Next

            ' Totaux
            e.Document.TableauSetValeurCellule("Tableau_Total", 1, 2, avis.Net.HT.ToCurrencyString(2))
            ' Totals rows: 1 for HT, 2 for TVA, 3 for TTC, all in column 2.
            e.Document.TableauSetValeurCellule("Tableau_Total", 2, 2, avis.Net.Tva.ToCurrencyString(2))
            e.Document.TableauSetValeurCellule("Tableau_Total", 3, 2, avis.Net.Ttc.ToCurrencyString(2))

            ' Explications ATM
            Dim withAtm As Boolean = False
            ' CVO detection and the mention fields follow the national writer's rule: any article
            ' with CVO fills the block, otherwise the four fields are cleared.
            For Each a In avis.Articles
                If a.HasCvo = True Then withAtm = True : Exit For
            Next

            If withAtm = True Then
                e.Document.FormFieldSetValue("MentionATM_Titre", "CVO EQUARISSAGE ATM {0} :".ToFormatInvariant(avis.Annee.Notation4Chiffres))
                e.Document.FormFieldSetValue("MentionATM_1", "Facturé au nom et pour le compte de l’ATM Ruminants, sise Tour Mattei – 207 Rue de Bercy – 75012 PARIS.")
                e.Document.FormFieldSetValue("MentionATM_2", "N° TVA ATM Ruminants : FR41798936274.")
                e.Document.FormFieldSetValue("MentionATM_3", "Option pour les débits autorisant les éleveurs à déduire la TVA.")
            Else
                e.Document.FormFieldSetValue("MentionATM_Titre", String.Empty)
                e.Document.FormFieldSetValue("MentionATM_1", String.Empty)
                e.Document.FormFieldSetValue("MentionATM_2", String.Empty)
                e.Document.FormFieldSetValue("MentionATM_3", String.Empty)
            End If

        End If

        ' return
        e.Handled = True

    End Sub

    ''' <summary>
    ''' Resets only the tables, using the same cleanup the writers run before sizing. Form fields
    ''' are left as they are, since every write sets each of them again.
    ''' </summary>
    Protected Overrides Sub OnDocumentResetWrittenData(e As DocumentWriteDataEventArgs(Of Cotisation, GallaTor.Office.Interop.WordDocument))
        'Gestion Error
        If e Is Nothing Then Throw New ArgumentNullException(NameOf(e))
        'Base.OnDocumentResetWrittenData
        MyBase.OnDocumentResetWrittenData(e)

        ' After this call each table is back to a single empty data row. The writers depend on
        ' that when they add Count - 1 rows.
        NettoyageTableaux(e.Document)

        'Return
        e.Handled = True

    End Sub

    ''' <summary>
    ''' Shrinks the Articles and TVA tables to their first two rows, empties row 2, and clears the
    ''' amount column of the totals table.
    ''' </summary>
    Private Shared Sub NettoyageTableaux(doc As GallaTor.Office.Interop.WordDocument)

        ' Rows are deleted from the last one down to row 3, so deleting a row never shifts the
        ' index of a row still to be deleted. A 5-row table loses rows 5, 4 and 3. A table with 2
        ' or fewer rows is left as is.
        With doc
            'Suppression des lignes du tableau Articles s'il existe(ne supprime pas ligne 2)
            For i As Integer = .TableauNombreLignes("Tableau_Articles") To 3 Step -1
                ' Only rows from 3 upward are removed. Row 2 is kept as the template row that the
                ' writers copy below, and it is emptied rather than deleted.
                .TableauSupprimeLigne("Tableau_Articles", i)
            Next i
            .TableauEffaceContenuLigne("Tableau_Articles", 2)

            'Suppression des lignes du tableau TVA(ne supprime pas la ligne 2)
            For i As Integer = .TableauNombreLignes("Tableau_TVA") To 3 Step -1
                ' TVA rows are removed in the same backward order, keeping rows 1 and 2.
                .TableauSupprimeLigne("Tableau_TVA", i)
            Next i
            ' Emptying row 2 means a table with a single item is simply overwritten by the writer,
            ' and a reset leaves no stale values behind.
            .TableauEffaceContenuLigne("Tableau_TVA", 2)

            'Suppression des colonnes résultats du tableau Totaux
            .TableauEffaceContenuColonne("Tableau_Total", 2)
        End With

    End Sub

#End Region

End Class

End Namespace
