' Fills a Word template with a direct-debit notice for one invoice. The year passed to the
' constructor picks the description, the template file and the write routine: 2013 or earlier uses
' the national layout, later years use the SEPA layout. Each write routine fills the form fields,
' then calls NettoyageTableaux to cut the article and VAT tables back to one empty data row. It
' then inserts the extra rows it needs and fills the cells from row 2. Invoices with a nonzero
' discount rate are cancelled, and the SEPA routine also cancels when the invoice has no mandate.
Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References
Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.InterServices.Objets

Namespace Editions.Documents.FenbeLor
    Friend NotInheritable Class Doc_AvisPrelevementAutoFenbeLor
        Inherits Lordaren.Core.Editions.LordarenWordDocument(Of Facturation.Objets.Facture)

        ''' <summary>
        ''' Set once in the constructor and never changed. Description, OnLoadingDocuments and
        ''' OnDocumentBeginWriteData all compare it with 2013, so the label, the template and the
        ''' fill routine always match for a given instance.
        ''' </summary>
        Private ReadOnly _Annee As Annee

#Region "Constructeurs"
        ''' <summary>
        ''' nombreExemplaires is passed to the base constructor as is; only the year is kept here.
        ''' </summary>
        Public Sub New(nombreExemplaires As Integer, annee As Annee)
            MyBase.New(nombreExemplaires)
            _Annee = annee
        End Sub
#End Region

#Region "Propriétés"
        Public Overrides ReadOnly Property Description() As String
            Get
                ' With a year of 2013 the label has no SEPA mention; from 2014 on it does. This is
                ' the same threshold used for the template choice.
                Return If(_Annee <= 2013, "Avis de prélèvement Chambre de fenbeLor", "Avis de prélèvement SEPA Chambre de fenbeLor")
            End Get
        End Property
#End Region

#Region "Evènements lecture fichier"
        ''' <summary>
        '''Choix du fichier modèle en fonction de l'année
        ''' </summary>
        Protected Overloads Overrides Sub OnLoadingDocuments(e As LoadingDocumentsInteropEventArgs)
            ' Checked before the base call so a missing argument fails here and not inside the
            ' base handler.
            If e Is Nothing Then Throw New ArgumentNullException(NameOf(e))
            ' The base handler runs first, and the template name is set after it, so the
            ' year-based choice replaces whatever the base put in ModeleFileName.
            MyBase.OnLoadingDocuments(e)
            ' Both templates sit under ModeleDirectory\Facturation. The field and table names
            ' written later must exist in the chosen file.
            e.ModeleFileName = If(_Annee <= 2013, ModeleDirectory & "\Facturation\RALLADOR_Avis de prelevement.doc", ModeleDirectory & "\Facturation\RALLADOR_Avis de prelevement SEPA.doc")
        End Sub
#End Region

#Region "Ecriture"
        Protected Overloads Overrides Sub OnDocumentBeginWriteData(e As DocumentWriteDataEventArgs(Of Facturation.Objets.Facture, Office.Interop.WordDocument))
            MyBase.OnDocumentBeginWriteData(e)
            ' The routine is chosen with the same 2013 test as the template, so a routine never
            ' writes to fields that belong to the other layout.
            If _Annee <= 2013 Then Write_PrelNational(e) Else Write_Sepa(e)
            ' Handled is set even when the routine has cancelled the notice.
            e.Handled = True
        End Sub

        ''' <summary>
        ''' Writes the pre-SEPA notice. It builds a header from the invoice and the address, then
        ''' fills the article, VAT and total tables, then sets or clears the levy mention.
        ''' </summary>
        Private Shared Sub Write_PrelNational(e As DocumentWriteDataEventArgs(Of Lordaren.Facturation.Objets.Facture, Office.Interop.WordDocument))
            Dim facture As Facturation.Objets.Facture = e.DataEntity
            Dim prestation = facture.Prestation


            ' A discounted invoice is dropped before anything is written, so the template stays
            ' untouched and Cancel tells the caller to skip it.
            If facture.TauxRemiseFacture <> 0 Then
                e.Cancel = True
                e.Handled = True
                Return
            End If

            Dim numeroTiers = facture.Tiers.FormattedNumeroTiers
            Dim cheptel As Cheptel = Nothing
            ' TryCast leaves cheptel as Nothing if the tiers is typed Cheptel but is not a Cheptel
            ' object. The mailing address then falls back to the invoice's own address.
            If facture.Tiers.NumeroTiers.TypeTiers = TypeTiersEnum.Cheptel Then cheptel = TryCast(facture.Tiers, Cheptel)
            Dim adr As IAdresse = If(cheptel Is Nothing, facture, cheptel.AdresseCourrier)

            ' Totals are recomputed before any amount is read, so Net and GroupesTva match the
            ' current articles.
            facture.RecalculTotaux()

            ' A notice that was already edited keeps the date of its first edition on reprints.
            ' Only a first edition uses the current time.
            Dim dateEdition As Date = If(facture.EditionAvisPrelevement Is Nothing, Date.Now, facture.EditionAvisPrelevement.SuiviInitial.DateHeureEdition)

            With e.Document
                .FormFieldSetValue("NumAvis", facture.LibelleNumeroOrdreComplet)
                .FormFieldSetValue("NumTitre", facture.LibelleNumeroTitreComplet)

                Dim commande = facture.Commande
                If commande Is Nothing Then
                    ' A dash stands in when there is no order, so the field is never left empty.
                    .FormFieldSetValue("NumCommande", " - ")
                Else
                    .FormFieldSetValue("NumCommande", commande.LibelleNumeroCommandeComplet)
                End If

                .FormFieldSetValue("DtSaisie", facture.DateCreation.ToShortDateString)

                .FormFieldSetValue("NomEleveur", adr.Destinataire1)
                .FormFieldSetValue("Adresse", adr.AdresseSeuleFormatted.ToPrintString)
                .FormFieldSetValue("CPVille", adr.CodePostalCommune)

                .FormFieldSetValue("DtEdition", dateEdition.ToShortDateString)
                .FormFieldSetValue("NumTiers", numeroTiers)
                ' The code is shown in parentheses when it exists. Otherwise the field is cleared.
                If String.IsNullOrEmpty(facture.Tiers.CodeBellemex) Then
                    .FormFieldSetValue("NumCompta", "")
                Else
                    .FormFieldSetValue("NumCompta", "(" & facture.Tiers.CodeBellemex & ")")
                End If
                .FormFieldSetValue("NomEleveurFact", facture.Destinataire1)
                .FormFieldSetValue("AdresseFact", facture.AdresseSeuleFormatted.ToPrintString)
                .FormFieldSetValue("CPVilleFact", facture.CodePostalCommune)

                ' Example: a service label "X" and a month label "Y" give "X - Y". With no month
                ' label, only "X" is used.
                Dim typeAvis As String = If(String.IsNullOrEmpty(facture.LibelleAnneeMoisCL), prestation.LibellePrestationForPrint, prestation.LibellePrestationForPrint & " - " & facture.LibelleAnneeMoisCL)
                .FormFieldSetValue("TypeAvis", typeAvis)
                .FormFieldSetValue("DtEcheance", facture.DemandeFacturation.DateReglement.ToShortDateString)

                ' The bank line uses the direct-debit agreement. Without one, the field still gets
                ' a lone full stop.
                If facture.AdhesionPrelevement IsNot Nothing Then
                    .FormFieldSetValue("InfoBanque", facture.AdhesionPrelevement.NomBanque & " n° " & facture.AdhesionPrelevement.RibComplet & ".")
                Else
                    .FormFieldSetValue("InfoBanque", ".")
                End If


                ' The variable is reused for the controller line, which defaults to a single
                ' space.
                typeAvis = " "
                ' The controller line appears only for a CLAIT service with a sector.
                ' SecteurExists is checked before GetSecteur, so an unknown sector keeps the blank
                ' default.
                If (Not String.IsNullOrEmpty(facture.SecteurCL)) AndAlso (prestation IsNot Nothing) AndAlso (prestation.CodeCategorie = "CLAIT") Then
                    Dim secteurControle As Secteur = Nothing
                    If Secteur.SecteurExists(facture.SecteurCL) Then
                        secteurControle = Secteur.GetSecteur(facture.SecteurCL)
                    End If
                    If secteurControle IsNot Nothing Then typeAvis = "Votre contrôleur laitier : " & secteurControle.NumeroSecteur & " - " & secteurControle.NomControleur
                End If
                .FormFieldSetValue("ControleurLaitier", typeAvis)

                ' The tables must be cut back to header plus row 2 before rows are inserted. If
                ' they are not, rows left from an earlier fill would add to the new ones and shift
                ' every index.
                NettoyageTableaux(e.Document)

                'tableau articles
                If facture.Articles.Count > 1 Then .TableauAjouterLignesDessous("Tableau_Articles", 2, facture.Articles.Count - 1)
                ' Rows are added below row 2 for each item beyond the first. For example, 4
                ' articles add 3 rows, giving data rows 2 to 5; one article adds none.
                If facture.GroupesTva.Count > 1 Then .TableauAjouterLignesDessous("Tableau_TVA", 2, facture.GroupesTva.Count - 1)

                Dim i As Integer = 0
                ' One format is used for the whole column, so every quantity shows two decimals or
                ' none.
                Dim formatNombre As String = If(facture.Articles.NombreElementsContainsDecimales, "N2", "N0")
                For Each article As Facturation.Objets.Article In facture.Articles
                    .TableauSetValeurCellule("Tableau_Articles", 2 + i, 1, article.NombreElement.ToCustomString(formatNombre))
                    ' Or evaluates both sides. For CLAIT services the observations are never
                    ' shown; otherwise, when present, they are put in parentheses on a new line
                    ' under the label.
                    If String.IsNullOrEmpty(article.Observations) Or facture.CodeCategoriePrestation = "CLAIT" Then
                        .TableauSetValeurCellule("Tableau_Articles", 2 + i, 2, article.TarifArticleLibelle)
                    Else
                        .TableauSetValeurCellule("Tableau_Articles", 2 + i, 2, ("{0}" & vbCr & "({1})").ToFormatInvariant(article.TarifArticleLibelle, article.Observations))
                    End If
                    ' Amounts are formatted as currency with two decimals. The code column holds
                    ' the article's VAT code, which links it to a row of the VAT table.
                    .TableauSetValeurCellule("Tableau_Articles", 2 + i, 3, article.TarifArticleMontantUnitHT.ToCurrencyString(2))
                    .TableauSetValeurCellule("Tableau_Articles", 2 + i, 4, article.Net.HT.ToCurrencyString(2))
                    .TableauSetValeurCellule("Tableau_Articles", 2 + i, 5, article.TarifArticleCodeTva)
                    i += 1
                Next article

                ' The VAT groups are copied out of the keyed collection and sorted with
                ' GroupeTva's own comparison, so their row order does not depend on the
                ' collection's order.
                Dim listeGroupes As New List(Of Facturation.Objets.GroupeTva)
                For Each kvp In facture.GroupesTva
                    listeGroupes.Add(kvp.Value)
                Next kvp
                listeGroupes.Sort()
                'tableau Tva
                i = 0
                For Each groupeTva In listeGroupes
                    ' Row 2 + i matches the rows created earlier. The list has exactly
                    ' GroupesTva.Count entries, so no row is left empty or written past.
                    .TableauSetValeurCellule("Tableau_TVA", 2 + i, 1, groupeTva.CodeTva)
                    .TableauSetValeurCellule("Tableau_TVA", 2 + i, 2, groupeTva.TotalHT.ToCurrencyString(2))
                    .TableauSetValeurCellule("Tableau_TVA", 2 + i, 3, groupeTva.TauxTva.ToPourcentString(2))
                    .TableauSetValeurCellule("Tableau_TVA", 2 + i, 4, groupeTva.TotalTva.ToCurrencyString(2))
                    i += 1
                Next groupeTva
                'tableau Total
                .TableauSetValeurCellule("Tableau_Total", 1, 2, facture.Net.HT.ToCurrencyString(2))
                ' Rows 1 to 3 of column 2 hold the net amount before tax, the VAT and the total
                ' with tax. NettoyageTableaux cleared this column beforehand.
                .TableauSetValeurCellule("Tableau_Total", 2, 2, facture.Net.Tva.ToCurrencyString(2))
                .TableauSetValeurCellule("Tableau_Total", 3, 2, facture.Net.Ttc.ToCurrencyString(2))

                'CVO
                Dim hasCVO As Boolean = False
                ' The loop stops at the first article with a levy, since one is enough to print
                ' the mention.
                For Each article As Facturation.Objets.Article In facture.Articles
                    If article.HasCvo Then
                        hasCVO = True
                        Exit For
                    End If
                Next article

                ' When there is no levy, all four mention fields are cleared, so template text or
                ' values from an earlier fill never show.
                If hasCVO Then
                    .FormFieldSetValue("MentionATM_Titre", "CVO EQUARISSAGE ATM {0} :".ToFormatInvariant(facture.Annee.Notation4Chiffres))
                    .FormFieldSetValue("MentionATM_1", "Facturé au nom et pour le compte de l’ATM Ruminants, sise Tour Mattei – 207 Rue de Bercy – 75012 PARIS.")
                    .FormFieldSetValue("MentionATM_2", "N° TVA ATM Ruminants : FR41798936274.")
                    .FormFieldSetValue("MentionATM_3", "Option pour les débits autorisant les éleveurs à déduire la TVA.")
                Else
                    .FormFieldSetValue("MentionATM_Titre", String.Empty)
                    .FormFieldSetValue("MentionATM_1", String.Empty)
                    .FormFieldSetValue("MentionATM_2", String.Empty)
                    .FormFieldSetValue("MentionATM_3", String.Empty)
                End If
                'fin Avis
            End With
            ' Handled is also set here, in addition to the caller.
            e.Handled = True
        End Sub

        ''' <summary>
        ''' Writes the SEPA notice. It follows the same steps as the national routine but adds the
        ''' mandate reference and the title date, and takes the bank details as IBAN and BIC from
        ''' the mandate.
        ''' </summary>
        Private Shared Sub Write_Sepa(e As DocumentWriteDataEventArgs(Of Lordaren.Facturation.Objets.Facture, Office.Interop.WordDocument))
            Dim facture As Facturation.Objets.Facture = e.DataEntity
            Dim prestation = facture.Prestation
            Dim Sepa As Facturation.Objets.SepaMuse = facture.Sepa

            ' A discounted invoice is cancelled before the mandate check, just as in the national
            ' layout.
            If facture.TauxRemiseFacture <> 0 Then
                e.Cancel = True
                e.Handled = True
                Return
            End If

            ' The mandate supplies the reference and the bank details, so without it the notice is
            ' cancelled and nothing is written.
            If Sepa Is Nothing Then
                e.Cancel = True
                e.Handled = True
                Return
            End If

            Dim numeroTiers = facture.Tiers.FormattedNumeroTiers
            Dim cheptel As Cheptel = Nothing
            If facture.Tiers.NumeroTiers.TypeTiers = TypeTiersEnum.Cheptel Then cheptel = TryCast(facture.Tiers, Cheptel)
            Dim adr As IAdresse = If(cheptel Is Nothing, facture, cheptel.AdresseCourrier)

            facture.RecalculTotaux()

            Dim dateEdition As Date = If(facture.EditionAvisPrelevement Is Nothing, Date.Now, facture.EditionAvisPrelevement.SuiviInitial.DateHeureEdition)

            With e.Document
                .FormFieldSetValue("NumAvis", facture.LibelleNumeroOrdreComplet)
                ' This layout shows the short title number, with its date in a separate field,
                ' unlike the full label used in the national layout.
                .FormFieldSetValue("NumTitre", facture.LibelleNumeroTitre)
                .FormFieldSetValue("DtTitre", facture.LibelleDateTitre)

                Dim commande = facture.Commande
                If commande Is Nothing Then
                    .FormFieldSetValue("NumCommande", " - ")
                Else
                    .FormFieldSetValue("NumCommande", commande.LibelleNumeroCommandeComplet)
                End If

                .FormFieldSetValue("DtSaisie", facture.DateCreation.ToShortDateString)

                ' The mandate reference is printed on every SEPA notice. Since Sepa is known not
                ' to be Nothing, the field is always filled.
                .FormFieldSetValue("NumRUM", Sepa.ReferenceUniqueMandat)

                .FormFieldSetValue("NomEleveur", adr.Destinataire1)
                .FormFieldSetValue("Adresse", adr.AdresseSeuleFormatted.ToPrintString)
                .FormFieldSetValue("CPVille", adr.CodePostalCommune)

                .FormFieldSetValue("DtEdition", dateEdition.ToShortDateString)
                .FormFieldSetValue("NumTiers", numeroTiers)
                If String.IsNullOrEmpty(facture.Tiers.CodeBellemex) Then
                    ' The same tiers code as in the national layout goes into a differently named
                    ' template field.
                    .FormFieldSetValue("NumOctave", "")
                Else
                    .FormFieldSetValue("NumOctave", "(" & facture.Tiers.CodeBellemex & ")")
                End If
                .FormFieldSetValue("NomEleveurFact", facture.Destinataire1)
                .FormFieldSetValue("AdresseFact", facture.AdresseSeuleFormatted.ToPrintString)
                .FormFieldSetValue("CPVilleFact", facture.CodePostalCommune)

                Dim typeAvis As String = If(String.IsNullOrEmpty(facture.LibelleAnneeMoisCL), prestation.LibellePrestationForPrint, prestation.LibellePrestationForPrint & " - " & facture.LibelleAnneeMoisCL)
                .FormFieldSetValue("TypeAvis", typeAvis)
                .FormFieldSetValue("DtEcheance", facture.DemandeFacturation.DateReglement.ToShortDateString)

                ' The bank line comes only from the mandate; the direct-debit agreement used in
                ' the national layout is not read here.
                .FormFieldSetValue("InfoBanque", Sepa.NomBanque & " IBAN : " & Sepa.Iban & " - BIC : " & Sepa.Bic & ".")

                typeAvis = " "
                ' Same rule as in the national layout: a CLAIT service with a known sector,
                ' otherwise a single space.
                If (Not String.IsNullOrEmpty(facture.SecteurCL)) AndAlso (prestation IsNot Nothing) AndAlso (prestation.CodeCategorie = "CLAIT") Then
                    Dim secteurControle As Secteur = Nothing
                    If Secteur.SecteurExists(facture.SecteurCL) Then
                        secteurControle = Secteur.GetSecteur(facture.SecteurCL)
                    End If
                    If secteurControle IsNot Nothing Then typeAvis = "Votre contrôleur laitier : " & secteurControle.NumeroSecteur & " - " & secteurControle.NomControleur
                End If
                .FormFieldSetValue("ControleurLaitier", typeAvis)

                ' The cleanup must run before rows are inserted, for the same reason as in the
                ' national layout.
                NettoyageTableaux(e.Document)

                'tableau articles
                If facture.Articles.Count > 1 Then .TableauAjouterLignesDessous("Tableau_Articles", 2, facture.Articles.Count - 1)
                ' For example, three VAT groups add two rows below row 2.
                If facture.GroupesTva.Count > 1 Then .TableauAjouterLignesDessous("Tableau_TVA", 2, facture.GroupesTva.Count - 1)

                Dim i As Integer = 0
                ' The quantity format is chosen once for the whole article table.
                Dim formatNombre As String = If(facture.Articles.NombreElementsContainsDecimales, "N2", "N0")
                For Each article As Facturation.Objets.Article In facture.Articles
                    .TableauSetValeurCellule("Tableau_Articles", 2 + i, 1, article.NombreElement.ToCustomString(formatNombre))
                    If String.IsNullOrEmpty(article.Observations) Or facture.CodeCategoriePrestation = "CLAIT" Then
                        .TableauSetValeurCellule("Tableau_Articles", 2 + i, 2, article.TarifArticleLibelle)
                    Else
                        .TableauSetValeurCellule("Tableau_Articles", 2 + i, 2, ("{0}" & vbCr & "({1})").ToFormatInvariant(article.TarifArticleLibelle, article.Observations))
                    End If
                    .TableauSetValeurCellule("Tableau_Articles", 2 + i, 3, article.TarifArticleMontantUnitHT.ToCurrencyString(2))
                    .TableauSetValeurCellule("Tableau_Articles", 2 + i, 4, article.Net.HT.ToCurrencyString(2))
                    .TableauSetValeurCellule("Tableau_Articles", 2 + i, 5, article.TarifArticleCodeTva)
                    i += 1
                Next article

                Dim listeGroupes As New List(Of Facturation.Objets.GroupeTva)
                For Each kvp In facture.GroupesTva
                    listeGroupes.Add(kvp.Value)
                Next kvp
                ' Sorting fixes the order of the VAT rows regardless of the collection's order.
                listeGroupes.Sort()
                'tableau Tva
                i = 0
                For Each groupeTva In listeGroupes
                    .TableauSetValeurCellule("Tableau_TVA", 2 + i, 1, groupeTva.CodeTva)
                    .TableauSetValeurCellule("Tableau_TVA", 2 + i, 2, groupeTva.TotalHT.ToCurrencyString(2))
                    .TableauSetValeurCellule("Tableau_TVA", 2 + i, 3, groupeTva.TauxTva.ToPourcentString(2))
                    .TableauSetValeurCellule("Tableau_TVA", 2 + i, 4, groupeTva.TotalTva.ToCurrencyString(2))
                    i += 1
                Next groupeTva
                'tableau Total
                .TableauSetValeurCellule("Tableau_Total", 1, 2, facture.Net.HT.ToCurrencyString(2))
                ' The totals go into the same three cells as in the national layout.
                .TableauSetValeurCellule("Tableau_Total", 2, 2, facture.Net.Tva.ToCurrencyString(2))
                .TableauSetValeurCellule("Tableau_Total", 3, 2, facture.Net.Ttc.ToCurrencyString(2))

                'CVO
                Dim hasCVO As Boolean = False
                ' A single article with a levy is enough to show the mention.
                For Each article As Facturation.Objets.Article In facture.Articles
                    If article.HasCvo Then
                        hasCVO = True
                        Exit For
                    End If
                Next article

                ' The mention fields are set or cleared in every case, so a refill never keeps old
                ' text.
                If hasCVO Then
                    .FormFieldSetValue("MentionATM_Titre", "CVO EQUARISSAGE ATM {0} :".ToFormatInvariant(facture.Annee.Notation4Chiffres))
                    .FormFieldSetValue("MentionATM_1", "Facturé au nom et pour le compte de l’ATM Ruminants, sise Tour Mattei – 207 Rue de Bercy – 75012 PARIS.")
                    .FormFieldSetValue("MentionATM_2", "N° TVA ATM Ruminants : FR41798936274.")
                    .FormFieldSetValue("MentionATM_3", "Option pour les débits autorisant les éleveurs à déduire la TVA.")
                Else
                    .FormFieldSetValue("MentionATM_Titre", String.Empty)
                    .FormFieldSetValue("MentionATM_1", String.Empty)
                    .FormFieldSetValue("MentionATM_2", String.Empty)
                    .FormFieldSetValue("MentionATM_3", String.Empty)
                End If
                'fin Avis
            End With
            e.Handled = True
        End Sub

        ''' <summary>
        ''' Only the tables are reset. The form fields keep their values until the next write
        ''' overwrites them.
        ''' </summary>
        Protected Overloads Overrides Sub OnDocumentResetWrittenData(e As DocumentWriteDataEventArgs(Of Facturation.Objets.Facture, Office.Interop.WordDocument))
            ' Checked before the base call, as in OnLoadingDocuments.
            If e Is Nothing Then Throw New ArgumentNullException(NameOf(e))
            MyBase.OnDocumentResetWrittenData(e)
            ' The same cleanup as before a write brings the tables back to their one-row template
            ' state.
            NettoyageTableaux(e.Document)
            e.Handled = True
        End Sub

        ''' <summary>
        ''' Cuts the article and VAT tables down to header plus one cleared data row, and empties
        ''' the total amounts column. For example, a table with 5 rows loses rows 5, 4 and 3. A
        ''' table with 2 rows or fewer skips the loop and only has row 2 cleared.
        ''' </summary>
        Private Shared Sub NettoyageTableaux(doc As Office.Interop.WordDocument)
            With doc
                ' Rows are deleted from the bottom up, so deleting a row never shifts the index of
                ' a row still to be deleted.
                For i = .TableauNombreLignes("Tableau_Articles") To 3 Step -1
                    .TableauSupprimeLigne("Tableau_Articles", i)
                Next i
                ' Row 2 is kept but emptied, because the write routines insert new rows below it
                ' and use it as the first data row.
                .TableauEffaceContenuLigne("Tableau_Articles", 2)

                'effachage tableau TVa
                For i = .TableauNombreLignes("Tableau_TVA") To 3 Step -1
                    .TableauSupprimeLigne("Tableau_TVA", i)
                Next i
                ' The same logic applies to the VAT table, leaving row 2 as the model for inserted
                ' rows.
                .TableauEffaceContenuLigne("Tableau_TVA", 2)

                'Effacage colonne Prix ht pour le total des HTs
                .TableauEffaceContenuColonne("Tableau_Total", 2)
            End With
        End Sub
#End Region

    End Class

End Namespace
