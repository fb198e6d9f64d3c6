' Produces a direct-debit notice for a contribution's invoice by filling a Word template. The year
' passed to the constructor picks both the template file and the writer: year 2013 or earlier uses
' the national debit layout, later years use the SEPA layout. When the base class loads the
' template it gets the file name here. For each contribution it calls the begin-write hook, which
' dispatches to one writer. Each writer fills form fields and three named tables, after first
' trimming the tables through the shared cleanup routine. The reset hook runs the same cleanup, so
' every write starts from a header plus one empty data row.
Imports System.Globalization
Imports Lordaren.Facturation.Objets
Imports GallaTor.Office.Interop
Imports GallaTor.Extensions

Namespace Editions.Documents.FenbeLor

    ''' <summary>
    ''' Word edition bound to a Cotisation; every value printed comes from the Facture reached
    ''' through the contribution.
    ''' </summary>
    Friend NotInheritable Class Doc_Cotis_AvisPrelevementAutoFenbeLor
        Inherits Lordaren.Core.Editions.LordarenWordDocument(Of Cotisation)

        ''' <summary>
        ''' Year that selects the layout; compared with 2013 in the description, the template choice
        ''' and the writer dispatch, so all three always agree.
        ''' </summary>
        Private ReadOnly _Annee As GallaTor.Objets.References.Annee

#Region "Constructeurs"

        ''' <summary>
        ''' The copy count goes to the base document; the year is kept for the template and layout
        ''' choice.
        ''' </summary>
        Public Sub New(ByVal nombreExemplaires As Integer, ByVal annee As GallaTor.Objets.References.Annee)
            MyBase.New(nombreExemplaires)
            _Annee = annee
        End Sub

#End Region

        ''' <summary>
        ''' Label of the edition, matching the layout chosen from the year; for example 2014 gives
        ''' the SEPA wording.
        ''' </summary>
        Public Overrides ReadOnly Property Description As String
            Get
                If (_Annee <= 2013) Then
                    Return "Avis de prélèvement Chambre de région Quarelia (sans remise)"
                Else
                    Return "Avis de prélèvement SEPA Chambre de région Quarelia (sans remise)"
                End If
            End Get
        End Property

#Region "Ecriture des donnees"

        ''' <summary>
        ''' Sets the template path before the base class opens it; both files sit under the
        ''' Facturation folder of the model directory.
        ''' </summary>
        Protected Overrides Sub OnLoadingDocuments(e As GallaTor.Objets.Editions.LoadingDocumentsInteropEventArgs)
            If (e Is Nothing) Then Throw New ArgumentNullException("e")
            Call MyBase.OnLoadingDocuments(e)

            ' Base sur laquelle se base le document
            If (_Annee <= 2013) Then
                ' InvariantCulture keeps the path formatting independent of the user's regional
                ' settings.
                e.ModeleFileName = String.Format(CultureInfo.InvariantCulture, "{0}\Facturation\RALLADOR_Avis de prelevement.doc", MyBase.ModeleDirectory)
            Else
                e.ModeleFileName = String.Format(CultureInfo.InvariantCulture, "{0}\Facturation\RALLADOR_Avis de prelevement SEPA.doc", MyBase.ModeleDirectory)
            End If

        End Sub

        ''' <summary>
        ''' Fills the document for one contribution by delegating to the writer that matches the
        ''' year.
        ''' </summary>
        Protected Overrides Sub OnDocumentBeginWriteData(e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            Call MyBase.OnDocumentBeginWriteData(e)

            ' Same 2013 threshold as the template choice, so each writer always meets the field
            ' and table names of its own template.
            If (_Annee <= 2013) Then
                Call Write_PrelNational(e)
            Else
                Call Write_Sepa(e)
            End If

            ' Marks the data as written even when the writer cancelled, so the base class does not
            ' try its own default writing.
            e.Handled = True

        End Sub

        ''' <summary>
        ''' Writes the pre-SEPA notice: header fields, bank details from the debit subscription,
        ''' article and VAT tables, totals and the optional levy mentions.
        ''' </summary>
        Private Shared Sub Write_PrelNational(e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of Cotisation, WordDocument))

            ' Every value below comes from this invoice; a contribution without an invoice would
            ' fail on the next line.
            Dim avis As Objets.Facture = e.DataEntity.Facture ' Facture du prélèvement
            Dim prestation As Objets.Prestation = avis.Prestation ' Type de la prestation
            '
            If (avis.TauxRemiseFacture <> 0) Then
                ' Invoices carrying a discount rate are not printed with this template; cancelling
                ' skips this contribution instead of writing a wrong notice.
                e.Cancel = True
                e.Handled = True
                Exit Sub
            End If
            '
            Dim numeroTiers As String = avis.Tiers.FormattedNumeroTiers
            ' Only a tiers typed as Cheptel is cast; if the cast fails, cheptel stays Nothing and
            ' the invoice address is used.
            Dim cheptel As Lordaren.Elevage.Objets.Belterex.Cheptel = Nothing
            If (avis.Tiers.NumeroTiers.TypeTiers = InterServices.Objets.TypeTiersEnum.Cheptel) Then
                cheptel = TryCast(avis.Tiers, Lordaren.Elevage.Objets.Belterex.Cheptel)
            End If
            ' Recipient address is the cheptel's mailing address when available, otherwise the
            ' invoice itself, which acts as the address.
            Dim adresseLivraison As GallaTor.Objets.Core.IAdresse = If(cheptel Is Nothing, CType(avis, GallaTor.Objets.Core.IAdresse), cheptel.AdresseCourrier)
            '
            avis.RecalculTotaux()
            ' Totals are recalculated just above, before any amount or VAT group is read, so the
            ' tables and totals match the current articles.
            Dim dateEditionAvis As DateTime
            ' A notice never edited before shows today's date; a reprint shows the date of its
            ' first edition.
            If (avis.EditionAvisPrelevement Is Nothing) Then dateEditionAvis = DateTime.Now Else dateEditionAvis = avis.EditionAvisPrelevement.SuiviInitial.DateHeureEdition
            ' Holds the prestation label first, then is reused for the dairy-controller line.
            Dim typeAvis As String

            With e.Document

                ' Tiers
                Call .FormFieldSetValue("NumAvis", avis.LibelleNumeroOrdreComplet)
                ' This layout prints the full title number with no separate title date field.
                Call .FormFieldSetValue("NumTitre", avis.LibelleNumeroTitreComplet)
                Dim commande As Facturation.Objets.Commande = avis.Commande
                If (commande Is Nothing) Then
                    Call .FormFieldSetValue("NumCommande", " - ")
                Else
                    Call .FormFieldSetValue("NumCommande", commande.LibelleNumeroCommandeComplet)
                End If
                Call .FormFieldSetValue("DtSaisie", avis.DateCreation.ToShortDateString)
                Call .FormFieldSetValue("NomEleveur", adresseLivraison.Destinataire1)
                Call .FormFieldSetValue("Adresse", adresseLivraison.AdresseSeuleFormatted.ToPrintString)
                Call .FormFieldSetValue("CPVille", adresseLivraison.CodePostalCommune)
                Call .FormFieldSetValue("DtEdition", dateEditionAvis.ToShortDateString)
                Call .FormFieldSetValue("NumTiers", numeroTiers)
                ' The tiers code is printed in parentheses, or the field is blanked so the
                ' template placeholder does not show.
                If (String.IsNullOrEmpty(avis.Tiers.CodeBellemex) = True) Then
                    Call .FormFieldSetValue("NumCompta", "")
                Else
                    Call .FormFieldSetValue("NumCompta", "(" & avis.Tiers.CodeBellemex & ")")
                End If
                Call .FormFieldSetValue("NomEleveurFact", avis.Destinataire1)
                Call .FormFieldSetValue("AdresseFact", avis.AdresseSeuleFormatted.ToPrintString)
                Call .FormFieldSetValue("CPVilleFact", avis.CodePostalCommune)

                If (String.IsNullOrEmpty(avis.LibelleAnneeMoisCL)) Then
                    typeAvis = prestation.LibellePrestationForPrint
                Else
                    typeAvis = prestation.LibellePrestationForPrint & " - " & avis.LibelleAnneeMoisCL
                End If
                Call .FormFieldSetValue("TypeAvis", typeAvis)
                Call .FormFieldSetValue("DtEcheance", avis.DemandeFacturation.DateReglement.ToShortDateString)

                If (avis.AdhesionPrelevement IsNot Nothing) Then
                    ' Bank name and full RIB come from the debit subscription; without one, the
                    ' field holds only a full stop.
                    Call .FormFieldSetValue("InfoBanque", avis.AdhesionPrelevement.NomBanque & " n° " & avis.AdhesionPrelevement.RibComplet & ".")
                Else
                    Call .FormFieldSetValue("InfoBanque", ".")
                End If

                typeAvis = " "
                ' The controller line appears only for CLAIT prestations that have a sector;
                ' otherwise the field gets a single space.
                If (Not String.IsNullOrEmpty(avis.SecteurCL) AndAlso (prestation IsNot Nothing) AndAlso prestation.CodeCategorie = "CLAIT") Then
                    Dim secteurCl As Lordaren.Elevage.Objets.Belterex.Secteur = Nothing
                    ' Existence is checked before the lookup, so an unknown sector code leaves the
                    ' default text instead of calling GetSecteur.
                    If (Lordaren.Elevage.Objets.Belterex.Secteur.SecteurExists(avis.SecteurCL)) Then
                        secteurCl = Lordaren.Elevage.Objets.Belterex.Secteur.GetSecteur(avis.SecteurCL)
                    End If
                    If (secteurCl IsNot Nothing) Then
                        typeAvis = String.Format(CultureInfo.InvariantCulture, "Votre contrôleur laitier : {0} - {1}", secteurCl.NumeroSecteur, secteurCl.NomControleur)
                    End If
                End If
                Call .FormFieldSetValue("ControleurLaitier", typeAvis)

                ' Ajoute les lignes libres directement dans le tableau (pour mise en forme complexe) 
                Call NettoyageTableaux(e.Document)
                ' After cleanup each table has one data row at row 2; adding Count - 1 rows below
                ' it gives rows 2 to Count + 1, so 3 articles leave rows 2, 3 and 4. With zero or
                ' one article no rows are added.
                If (avis.Articles.Count > 1) Then Call .TableauAjouterLignesDessous("Tableau_Articles", 2, avis.Articles.Count - 1)
                If (avis.GroupesTva.Count > 1) Then Call .TableauAjouterLignesDessous("Tableau_TVA", 2, avis.GroupesTva.Count - 1)

                ' Articles
                Dim index As Int32 = 0

                ' A single format for the whole quantity column: two decimals if any article has a
                ' decimal quantity, none otherwise.
                Dim formatString As String = If(avis.Articles.NombreElementsContainsDecimales, "N2", "N0")
                For Each article As Facturation.Objets.Article In avis.Articles
                    ' Article n, counted from zero, goes to row 2 + n, the same rows created
                    ' above.
                    Call .TableauSetValeurCellule("Tableau_Articles", 2 + index, 1, article.NombreElement.ToCustomString(formatString))
                    ' Observations are added under the label in parentheses on a new line, except
                    ' for CLAIT invoices, which always show the bare label.
                    If (String.IsNullOrEmpty(article.Observations) Or avis.CodeCategoriePrestation = "CLAIT") Then
                        Call .TableauSetValeurCellule("Tableau_Articles", 2 + index, 2, article.TarifArticleLibelle)
                    Else
                        Call .TableauSetValeurCellule("Tableau_Articles", 2 + index, 2, String.Format(CultureInfo.InvariantCulture, "{0}" & vbLf & "({1})", article.TarifArticleLibelle, article.Observations))
                    End If
                    Call .TableauSetValeurCellule("Tableau_Articles", 2 + index, 3, article.TarifArticleMontantUnitHT.ToCurrencyString(2))
                    Call .TableauSetValeurCellule("Tableau_Articles", 2 + index, 4, article.Net.HT.ToCurrencyString(2))
                    Call .TableauSetValeurCellule("Tableau_Articles", 2 + index, 5, article.TarifArticleCodeTva)
                    index += 1
                Next

                ' VAT groups are stored by integer key; copying the values to a list allows them
                ' to be printed in the order defined by GroupeTva's own comparison.
                Dim membres As New List(Of GroupeTva)
                For Each groupeTva As KeyValuePair(Of Int32, GroupeTva) In avis.GroupesTva
                    Call membres.Add(groupeTva.Value)
                Next
                ' List.Sort with no comparer uses GroupeTva's default comparison, so row order
                ' depends on how GroupeTva compares itself.
                Call membres.Sort()
                ' On parcourt la GroupeTva
                index = 0
                For Each groupeTva As GroupeTva In membres
                    Call .TableauSetValeurCellule("Tableau_TVA", 2 + index, 1, groupeTva.CodeTva)
                    Call .TableauSetValeurCellule("Tableau_TVA", 2 + index, 2, groupeTva.TotalHT.ToCurrencyString(2))
                    Call .TableauSetValeurCellule("Tableau_TVA", 2 + index, 3, groupeTva.TauxTva.ToPourcentString(2))
                    Call .TableauSetValeurCellule("Tableau_TVA", 2 + index, 4, groupeTva.TotalTva.ToCurrencyString(2))
                    index += 1
                Next
                ' Total
                Call .TableauSetValeurCellule("Tableau_Total", 1, 2, avis.Net.HT.ToCurrencyString(2))
                ' Totals table holds HT, VAT and TTC in rows 1, 2 and 3 of column 2, the column
                ' the cleanup empties.
                Call .TableauSetValeurCellule("Tableau_Total", 2, 2, avis.Net.Tva.ToCurrencyString(2))
                Call .TableauSetValeurCellule("Tableau_Total", 3, 2, avis.Net.Ttc.ToCurrencyString(2))

                ' Cvo
                Dim hasCvo As Boolean = False
                ' A single article with a levy is enough to print the levy block; the loop stops
                ' at the first one.
                For Each articleLocal As BaseArticle In avis.Articles
                    If (articleLocal.HasCvo) Then
                        hasCvo = True
                        Exit For
                    End If
                Next
                If (hasCvo = True) Then
                    ' Fixed title and legal lines for the levy, with the invoice year in four
                    ' digits.
                    Call .FormFieldSetValue("MentionATM_Titre", "CVO EQUARISSAGE ATM {0} :".ToFormatInvariant(avis.Annee.Notation4Chiffres))
                    Call .FormFieldSetValue("MentionATM_1", "Facturé au nom et pour le compte de l’ATM Ruminants, sise Tour Mattei – 207 Rue de Bercy – 75012 PARIS.")
                    Call .FormFieldSetValue("MentionATM_2", "N° TVA ATM Ruminants : FR41798936274.")
                    Call .FormFieldSetValue("MentionATM_3", "Option pour les débits autorisant les éleveurs à déduire la TVA.")
                Else
                    ' Without a levy all four fields are blanked, so the template's placeholders
                    ' do not remain in the notice.
                    Call .FormFieldSetValue("MentionATM_Titre", String.Empty)
                    Call .FormFieldSetValue("MentionATM_1", String.Empty)
                    Call .FormFieldSetValue("MentionATM_2", String.Empty)
                    Call .FormFieldSetValue("MentionATM_3", String.Empty)
                End If

            End With

            ' Set again so the base class sees the data as written once the writer finishes
            ' normally.
            e.Handled = True

        End Sub

        ''' <summary>
        ''' Writes the SEPA notice; same layout steps as the national writer, with the mandate
        ''' reference, IBAN and BIC in place of the RIB.
        ''' </summary>
        Private Shared Sub Write_Sepa(e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of Cotisation, WordDocument))

            Dim avis As Objets.Facture = e.DataEntity.Facture ' Facture du prélèvement
            Dim prestation As Objets.Prestation = avis.Prestation ' Type de la prestation
            ' Mandate data; without it no RUM or IBAN can be printed.
            Dim sepaMuse As SepaMuse = avis.Sepa
            '
            If (avis.TauxRemiseFacture <> 0) Then
                e.Cancel = True
                e.Handled = True
                Exit Sub
            ElseIf (sepaMuse Is Nothing) Then
                ' A missing SEPA mandate cancels the notice just like a discounted invoice; the
                ' discount test is checked first.
                e.Cancel = True
                e.Handled = True
                Exit Sub
            End If
            '
            Dim numeroTiers As String = avis.Tiers.FormattedNumeroTiers
            Dim cheptel As Lordaren.Elevage.Objets.Belterex.Cheptel = Nothing
            If (avis.Tiers.NumeroTiers.TypeTiers = InterServices.Objets.TypeTiersEnum.Cheptel) Then
                cheptel = TryCast(avis.Tiers, Lordaren.Elevage.Objets.Belterex.Cheptel)
            End If
            Dim adresseLivraison As GallaTor.Objets.Core.IAdresse = If(cheptel Is Nothing, CType(avis, GallaTor.Objets.Core.IAdresse), cheptel.AdresseCourrier)
            '
            avis.RecalculTotaux()
            Dim dateEditionAvis As DateTime
            If (avis.EditionAvisPrelevement Is Nothing) Then dateEditionAvis = DateTime.Now Else dateEditionAvis = avis.EditionAvisPrelevement.SuiviInitial.DateHeureEdition
            Dim typeAvis As String

            With e.Document

                ' Tiers
                Call .FormFieldSetValue("NumAvis", avis.LibelleNumeroOrdreComplet)
                ' The SEPA template splits the title into number and date fields instead of the
                ' full title label.
                Call .FormFieldSetValue("NumTitre", avis.LibelleNumeroTitre)
                Call .FormFieldSetValue("DtTitre", avis.LibelleDateTitre)
                Dim commande As Facturation.Objets.Commande = avis.Commande
                If (commande Is Nothing) Then
                    Call .FormFieldSetValue("NumCommande", " - ")
                Else
                    Call .FormFieldSetValue("NumCommande", commande.LibelleNumeroCommandeComplet)
                End If
                Call .FormFieldSetValue("DtSaisie", avis.DateCreation.ToShortDateString)
                ' The unique mandate reference identifies the authorisation behind the debit.
                Call .FormFieldSetValue("NumRUM", sepaMuse.ReferenceUniqueMandat)
                Call .FormFieldSetValue("NomEleveur", adresseLivraison.Destinataire1)
                Call .FormFieldSetValue("Adresse", adresseLivraison.AdresseSeuleFormatted.ToPrintString)
                Call .FormFieldSetValue("CPVille", adresseLivraison.CodePostalCommune)
                Call .FormFieldSetValue("DtEdition", dateEditionAvis.ToShortDateString)
                Call .FormFieldSetValue("NumTiers", numeroTiers)
                If (String.IsNullOrEmpty(avis.Tiers.CodeBellemex) = True) Then
                    ' Same tiers code as the national layout, written to the field name used by
                    ' the SEPA template.
                    Call .FormFieldSetValue("NumOctave", "")
                Else
                    Call .FormFieldSetValue("NumOctave", "(" & avis.Tiers.CodeBellemex & ")")
                End If
                Call .FormFieldSetValue("NomEleveurFact", avis.Destinataire1)
                Call .FormFieldSetValue("AdresseFact", avis.AdresseSeuleFormatted.ToPrintString)
                Call .FormFieldSetValue("CPVilleFact", avis.CodePostalCommune)

                If (String.IsNullOrEmpty(avis.LibelleAnneeMoisCL)) Then
                    typeAvis = prestation.LibellePrestationForPrint
                Else
                    typeAvis = prestation.LibellePrestationForPrint & " - " & avis.LibelleAnneeMoisCL
                End If
                Call .FormFieldSetValue("TypeAvis", typeAvis)
                Call .FormFieldSetValue("DtEcheance", avis.DemandeFacturation.DateReglement.ToShortDateString)

                ' Bank details come from the mandate, not from the debit subscription, and are
                ' printed even if a part is empty.
                Call .FormFieldSetValue("InfoBanque", sepaMuse.NomBanque & " IBAN : " & sepaMuse.Iban & " - BIC : " & sepaMuse.Bic & ".")

                typeAvis = " "
                If (Not String.IsNullOrEmpty(avis.SecteurCL) AndAlso (prestation IsNot Nothing) AndAlso prestation.CodeCategorie = "CLAIT") Then
                    Dim secteurCl As Lordaren.Elevage.Objets.Belterex.Secteur = Nothing
                    If (Lordaren.Elevage.Objets.Belterex.Secteur.SecteurExists(avis.SecteurCL)) Then
                        secteurCl = Lordaren.Elevage.Objets.Belterex.Secteur.GetSecteur(avis.SecteurCL)
                    End If
                    If (secteurCl IsNot Nothing) Then
                        typeAvis = String.Format(CultureInfo.InvariantCulture, "Votre contrôleur laitier : {0} - {1}", secteurCl.NumeroSecteur, secteurCl.NomControleur)
                    End If
                End If
                Call .FormFieldSetValue("ControleurLaitier", typeAvis)

                ' Ajoute les lignes libres directement dans le tableau (pour mise en forme complexe) 
                Call NettoyageTableaux(e.Document)
                ' Same row expansion as the national writer: one data row after cleanup, plus
                ' Count - 1 rows, starting from row 2.
                If (avis.Articles.Count > 1) Then Call .TableauAjouterLignesDessous("Tableau_Articles", 2, avis.Articles.Count - 1)
                If (avis.GroupesTva.Count > 1) Then Call .TableauAjouterLignesDessous("Tableau_TVA", 2, avis.GroupesTva.Count - 1)

                ' Articles
                Dim index As Int32 = 0

                ' One format for all quantities, two decimals as soon as any article has decimals.
                Dim formatString As String = If(avis.Articles.NombreElementsContainsDecimales, "N2", "N0")
                For Each article As Facturation.Objets.Article In avis.Articles
                    Call .TableauSetValeurCellule("Tableau_Articles", 2 + index, 1, article.NombreElement.ToCustomString(formatString))
                    If (String.IsNullOrEmpty(article.Observations) Or avis.CodeCategoriePrestation = "CLAIT") Then
                        Call .TableauSetValeurCellule("Tableau_Articles", 2 + index, 2, article.TarifArticleLibelle)
                    Else
                        Call .TableauSetValeurCellule("Tableau_Articles", 2 + index, 2, String.Format(CultureInfo.InvariantCulture, "{0}" & vbLf & "({1})", article.TarifArticleLibelle, article.Observations))
                    End If
                    Call .TableauSetValeurCellule("Tableau_Articles", 2 + index, 3, article.TarifArticleMontantUnitHT.ToCurrencyString(2))
                    Call .TableauSetValeurCellule("Tableau_Articles", 2 + index, 4, article.Net.HT.ToCurrencyString(2))
                    Call .TableauSetValeurCellule("Tableau_Articles", 2 + index, 5, article.TarifArticleCodeTva)
                    index += 1
                Next

                ' VAT groups copied from the keyed collection and sorted by GroupeTva's own
                ' comparison before printing.
                Dim membres As New List(Of GroupeTva)
                For Each groupeTva As KeyValuePair(Of Int32, GroupeTva) In avis.GroupesTva
                    Call membres.Add(groupeTva.Value)
                Next
                Call membres.Sort()
                ' On parcourt la GroupeTva
                index = 0
                For Each groupeTva As GroupeTva In membres
                    Call .TableauSetValeurCellule("Tableau_TVA", 2 + index, 1, groupeTva.CodeTva)
                    Call .TableauSetValeurCellule("Tableau_TVA", 2 + index, 2, groupeTva.TotalHT.ToCurrencyString(2))
                    Call .TableauSetValeurCellule("Tableau_TVA", 2 + index, 3, groupeTva.TauxTva.ToPourcentString(2))
                    Call .TableauSetValeurCellule("Tableau_TVA", 2 + index, 4, groupeTva.TotalTva.ToCurrencyString(2))
                    index += 1
                Next
                ' Total
                Call .TableauSetValeurCellule("Tableau_Total", 1, 2, avis.Net.HT.ToCurrencyString(2))
                Call .TableauSetValeurCellule("Tableau_Total", 2, 2, avis.Net.Tva.ToCurrencyString(2))
                Call .TableauSetValeurCellule("Tableau_Total", 3, 2, avis.Net.Ttc.ToCurrencyString(2))

                ' Cvo
                Dim hasCvo As Boolean = False
                For Each articleLocal As BaseArticle In avis.Articles
                    If (articleLocal.HasCvo) Then
                        hasCvo = True
                        Exit For
                    End If
                Next
                If (hasCvo = True) Then
                    Call .FormFieldSetValue("MentionATM_Titre", "CVO EQUARISSAGE ATM {0} :".ToFormatInvariant(avis.Annee.Notation4Chiffres))
                    Call .FormFieldSetValue("MentionATM_1", "Facturé au nom et pour le compte de l’ATM Ruminants, sise Tour Mattei – 207 Rue de Bercy – 75012 PARIS.")
                    Call .FormFieldSetValue("MentionATM_2", "N° TVA ATM Ruminants : FR41798936274.")
                    Call .FormFieldSetValue("MentionATM_3", "Option pour les débits autorisant les éleveurs à déduire la TVA.")
                Else
                    Call .FormFieldSetValue("MentionATM_Titre", String.Empty)
                    Call .FormFieldSetValue("MentionATM_1", String.Empty)
                    Call .FormFieldSetValue("MentionATM_2", String.Empty)
                    Call .FormFieldSetValue("MentionATM_3", String.Empty)
                End If

            End With

            ' Marks the document as written for the base class.
            e.Handled = True

        End Sub

        ''' <summary>
        ''' Empties what a writer put into the tables, leaving them in the state the writers expect
        ''' before they add rows.
        ''' </summary>
        Protected Overrides Sub OnDocumentResetWrittenData(e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            If (e Is Nothing) Then Throw New ArgumentNullException("e")
            Call MyBase.OnDocumentResetWrittenData(e)
            ' Form fields are left to the base reset; only the tables are trimmed here.
            Call NettoyageTableaux(e.Document)
            e.Handled = True
        End Sub

        ''' <summary>
        ''' Brings both detail tables back to two rows with row 2 emptied, and clears the amounts
        ''' column of the totals table.
        ''' </summary>
        Private Shared Sub NettoyageTableaux(doc As WordDocument)

            With doc

                ' On ne garde que les deux premières lignes du tableau
                For index As Int32 = .TableauNombreLignes("Tableau_Articles") To 3 Step -1
                    ' Rows are deleted from the last one down to row 3, so deleting a row never
                    ' shifts the number of a row still to delete.
                    Call .TableauSupprimeLigne("Tableau_Articles", index)
                Next
                ' Row 2 is kept as the template row that the writers extend, but its old values
                ' are erased.
                Call .TableauEffaceContenuLigne("Tableau_Articles", 2)
                ' On ne garde que les deux premières lignes du tableau
                For index As Int32 = .TableauNombreLignes("Tableau_TVA") To 3 Step -1
                    ' Same trimming for the VAT table: delete from the bottom up, keep rows 1 and
                    ' 2.
                    Call .TableauSupprimeLigne("Tableau_TVA", index)
                Next
                ' Clears the template VAT row before it is refilled or extended.
                Call .TableauEffaceContenuLigne("Tableau_TVA", 2)
                ' Total
                Call .TableauEffaceContenuColonne("Tableau_Total", 2)

            End With

        End Sub

#End Region

    End Class

End Namespace
