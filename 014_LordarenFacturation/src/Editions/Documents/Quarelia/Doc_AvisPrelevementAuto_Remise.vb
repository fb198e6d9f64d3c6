' Fills a Word direct-debit notice for an invoice that carries a discount, and skips the invoice
' when its discount rate is zero. The loading hook picks the template. The write hook fills the
' header form fields. It then grows the article and VAT tables to fit the invoice and writes their
' cells, followed by the totals. The tables are first trimmed back to one empty data row by
' NettoyageTableaux, which the reset hook also calls, so row indexes always start from the
' template's layout.
Imports GallaTor
Imports GallaTor.Extensions
Imports GallaTor.Office.Interop
Imports GallaTor.Objets.Editions
Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.Facturation.Objets

Namespace Editions.Documents.Quarelia

    Friend NotInheritable Class Doc_AvisPrelevementAuto_Remise
        Inherits Lordaren.Core.Editions.LordarenWordDocument(Of Facture)

        Public Sub New(nombreExemplaires As Integer)
            MyBase.New(nombreExemplaires)
        End Sub

        Public Overloads Overrides ReadOnly Property Description() As String
            Get
                Return "Avis de prélèvement Chambre Régionale"
            End Get
        End Property

        ''' <summary>
        ''' Sets the template file for this notice, under the Facturation folder of the model
        ''' directory.
        ''' </summary>
        Protected Overrides Sub OnLoadingDocuments(e As LoadingDocumentsInteropEventArgs)
            MyBase.OnLoadingDocuments(e)
            'Modele document
            If e Is Nothing Then Throw New ArgumentNullException("e")
            e.ModeleFileName = Me.ModeleDirectory & "\Facturation\DALROLOR_Avis de prelevement Remise.doc"
        End Sub

        Protected Overrides Sub OnDocumentBeginWriteData(e As DocumentWriteDataEventArgs(Of Facture, WordDocument))
            MyBase.OnDocumentBeginWriteData(e)
            If e Is Nothing Then Throw New ArgumentNullException("e")

            Dim facture As Facture = e.DataEntity
            Dim prestation As Prestation = facture.Prestation

            ' A zero discount rate cancels this document. Handled is still set at the end of the
            ' method.
            If facture.TauxRemiseFacture = 0 Then
                e.Cancel = True
            Else

                'NUM TIERS
                Dim codeTiers As String = facture.Tiers.FormattedNumeroTiers

                'Cheptel ou Tiers
                Dim cheptel As Cheptel = Nothing
                ' The cast is tried only when the tiers type is Cheptel. If the cast fails,
                ' cheptel stays Nothing and the invoice's own address is used.
                If facture.Tiers.NumeroTiers.TypeTiers = Lordaren.InterServices.Objets.TypeTiersEnum.Cheptel Then cheptel = TryCast(facture.Tiers, Cheptel)
                'Adresse d'edition
                Dim adresse As GallaTor.Objets.Core.IAdresse
                ' A cheptel is addressed at its mailing address; otherwise the invoice itself
                ' serves as the IAdresse.
                adresse = If(cheptel Is Nothing, facture, cheptel.AdresseCourrier)

                'Recalcul du net
                facture.RecalculTotaux()

                'Date d'edition
                Dim dtEdition As Date
                ' A notice that was already edited keeps its first edition date, so a reprint
                ' shows the original date rather than today's.
                dtEdition = If(facture.EditionAvisPrelevement Is Nothing, Date.Now, facture.EditionAvisPrelevement.SuiviInitial.DateHeureEdition)

                Dim doc As WordDocument = e.Document
                With doc

                    .FormFieldSetValue("NumAvis", facture.LibelleNumeroOrdreComplet)
                    .FormFieldSetValue("NumTitre", facture.LibelleNumeroTitreComplet)


                    'NUM CDE : GEREE A PART
                    Dim cde As Commande = facture.Commande
                    ' An invoice with no order prints " - " instead of an order number.
                    If cde Is Nothing Then
                        .FormFieldSetValue("NumCommande", " - ")
                    Else
                        .FormFieldSetValue("NumCommande", cde.LibelleNumeroCommandeComplet)
                    End If


                    'DT SAISIE
                    .FormFieldSetValue("DtSaisie", facture.DateCreation.ToShortDateString)

                    'ADRESSE
                    .FormFieldSetValue("NomEleveur", adresse.Destinataire1)
                    .FormFieldSetValue("Adresse", adresse.AdresseSeuleFormatted.ToPrintString)
                    .FormFieldSetValue("CPVille", adresse.CodePostalCommune)

                    'NUMERO CHEPTEL & NUMERO COMPTABLE
                    .FormFieldSetValue("DtEdition", dtEdition.ToShortDateString)
                    .FormFieldSetValue("NumTiers", codeTiers)
                    ' The accounting code is wrapped in parentheses only when present; otherwise
                    ' the field is blanked.
                    If String.IsNullOrEmpty(facture.Tiers.CodeBellemex) Then
                        .FormFieldSetValue("NumCompta", "")
                    Else
                        .FormFieldSetValue("NumCompta", "(" & facture.Tiers.CodeBellemex & ")")
                    End If
                    'Adresse facturation
                    .FormFieldSetValue("NomEleveurFact", facture.Destinataire1)
                    .FormFieldSetValue("AdresseFact", facture.AdresseSeuleFormatted.ToPrintString)
                    .FormFieldSetValue("CPVilleFact", facture.CodePostalCommune)

                    ' Four cases: no prestation and no month label gives " "; no prestation gives
                    ' the month label alone; a prestation without a month label gives its print
                    ' label; both give, for example, "label - month label".
                    Dim typeAvis As String = If(prestation Is Nothing, If(String.IsNullOrEmpty(facture.LibelleAnneeMoisCL), " ", facture.LibelleAnneeMoisCL), If(String.IsNullOrEmpty(facture.LibelleAnneeMoisCL), prestation.LibellePrestationForPrint, prestation.LibellePrestationForPrint & " - " & facture.LibelleAnneeMoisCL))
                    .FormFieldSetValue("TypeAvis", typeAvis)
                    ' The P2 format scales the rate, so 0.05 prints as 5.00 percent with two
                    ' decimals.
                    .FormFieldSetValue("Remise", "Remise {0:P2}".ToFormat(facture.TauxRemiseFacture))
                    .FormFieldSetValue("MessageRemise", "Une remise de {0:P2} vous a été accordée sur cette prestation car vous avez choisi de payer par prélèvement automatique.".ToFormat(facture.TauxRemiseFacture))

                    'DT ECHEANCE
                    .FormFieldSetValue("DtEcheance", facture.DemandeFacturation.DateReglement.ToShortDateString)

                    'BANQUE
                    If Not facture.AdhesionPrelevement Is Nothing Then
                        .FormFieldSetValue("InfoBanque", facture.AdhesionPrelevement.NomBanque & " n° " & facture.AdhesionPrelevement.RibComplet & ".")
                    Else
                        .FormFieldSetValue("InfoBanque", ".")
                    End If

                    'CONTROLEUR LAITIER
                    Dim textControleur As String = " "
                    ' The controller line is filled only for a CLAIT prestation whose SecteurCL is
                    ' non-empty and matches an existing Secteur; every other case leaves a single
                    ' space.
                    If facture.SecteurCL <> "" AndAlso Not prestation Is Nothing AndAlso prestation.CodeCategorie = "CLAIT" Then
                        Dim secteurLaitier As Secteur = Nothing
                        If Secteur.SecteurExists(facture.SecteurCL) Then secteurLaitier = Secteur.GetSecteur(facture.SecteurCL)
                        If Not secteurLaitier Is Nothing Then textControleur = "Votre contrôleur laitier : " & secteurLaitier.NumeroSecteur & " - " & secteurLaitier.NomControleur
                    End If
                    .FormFieldSetValue("ControleurLaitier", textControleur)


                    'Ajout eventuels articles
                    NettoyageTableaux(e.Document)
                    If facture.Articles.Count > 1 Then
                        ' Row 2 is the first data row, so 3 articles add 2 rows below it, giving
                        ' rows 2 to 4.
                        .TableauAjouterLignesDessous("Tableau_Articles", 2, facture.Articles.Count - 1)
                    End If
                    If facture.GroupesTva.Count > 1 Then
                        .TableauAjouterLignesDessous("Tableau_TVA", 2, facture.GroupesTva.Count - 1)
                    End If


                    Dim indexArticle As Integer = 0
                    ' When any article quantity has decimals, every quantity is printed with two
                    ' decimals; otherwise all are printed as whole numbers.
                    Dim formatNombreElement As String = If(facture.Articles.NombreElementsContainsDecimales, "N2", "N0")
                    For Each article As Article In facture.Articles

                        .TableauSetValeurCellule("Tableau_Articles", 2 + indexArticle, 1, article.NombreElement.ToCustomString(formatNombreElement))
                        ' Observations are appended on a second line of the label unless they are
                        ' empty or the invoice is in the CLAIT category.
                        If String.IsNullOrEmpty(article.Observations) Or facture.CodeCategoriePrestation = "CLAIT" Then
                            .TableauSetValeurCellule("Tableau_Articles", 2 + indexArticle, 2, article.TarifArticleLibelle)
                        Else
                            .TableauSetValeurCellule("Tableau_Articles", 2 + indexArticle, 2, ("{0}" & vbLf & "({1})").ToFormatInvariant(article.TarifArticleLibelle, article.Observations))
                        End If
                        .TableauSetValeurCellule("Tableau_Articles", 2 + indexArticle, 3, article.MontantUnitBrutHT.ToCurrencyString(2))
                        ' The unit total is printed with 3 decimals, while the other amounts use
                        ' 2.
                        .TableauSetValeurCellule("Tableau_Articles", 2 + indexArticle, 4, article.MontantUnitTotalHT.ToCurrencyString(3))
                        .TableauSetValeurCellule("Tableau_Articles", 2 + indexArticle, 5, article.Net.Ht.ToCurrencyString(2))
                        .TableauSetValeurCellule("Tableau_Articles", 2 + indexArticle, 6, article.TarifArticleCodeTva)

                        indexArticle += 1
                    Next

                    ' The VAT groups are copied out of the dictionary and sorted with GroupeTva's
                    ' own comparison, so the table order does not depend on the dictionary keys.
                    Dim lstGroupesTva As New List(Of GroupeTva)
                    For Each kvp As KeyValuePair(Of Integer, GroupeTva) In facture.GroupesTva
                        lstGroupesTva.Add(kvp.Value)
                    Next
                    lstGroupesTva.Sort()

                    indexArticle = 0
                    For Each groupeTva As GroupeTva In lstGroupesTva
                        .TableauSetValeurCellule("Tableau_TVA", 2 + indexArticle, 1, groupeTva.CodeTva)
                        .TableauSetValeurCellule("Tableau_TVA", 2 + indexArticle, 2, groupeTva.TotalHT.ToCurrencyString(2))
                        .TableauSetValeurCellule("Tableau_TVA", 2 + indexArticle, 3, groupeTva.TauxTva.ToPourcentString(2))
                        .TableauSetValeurCellule("Tableau_TVA", 2 + indexArticle, 4, groupeTva.TotalTva.ToCurrencyString(2))

                        indexArticle += 1
                    Next
                    ' The totals come from facture.Net, which was recomputed earlier in this
                    ' method.
                    .TableauSetValeurCellule("Tableau_Total", 1, 2, facture.Net.Ht.ToCurrencyString(2))
                    .TableauSetValeurCellule("Tableau_Total", 2, 2, facture.Net.Tva.ToCurrencyString(2))
                    .TableauSetValeurCellule("Tableau_Total", 3, 2, facture.Net.Ttc.ToCurrencyString(2))

                End With
            End If

            ' Handled is set even when the write was cancelled above.
            e.Handled = True
        End Sub

        ''' <summary>
        ''' Resetting only empties the tables; the form fields keep their values until the next
        ''' write sets them.
        ''' </summary>
        Protected Overloads Overrides Sub OnDocumentResetWrittenData(e As DocumentWriteDataEventArgs(Of Facture, WordDocument))
            MyBase.OnDocumentResetWrittenData(e)

            If e Is Nothing Then Throw New ArgumentNullException("e")

            NettoyageTableaux(e.Document)
            e.Handled = True
        End Sub

        ''' <summary>
        ''' Rows are deleted from the last row down to row 3, so each deletion leaves the lower
        ''' indexes untouched. Row 2 is then cleared rather than removed, because the write step
        ''' adds rows below it. Only column 2 of the totals table holds values, so only that column
        ''' is cleared.
        ''' </summary>
        Private Shared Sub NettoyageTableaux(doc As WordDocument)
            With doc
                For index As Integer = .TableauNombreLignes("Tableau_Articles") To 3 Step -1
                    .TableauSupprimeLigne("Tableau_Articles", index)
                Next
                .TableauEffaceContenuLigne("Tableau_Articles", 2)

                For index As Integer = .TableauNombreLignes("Tableau_TVA") To 3 Step -1
                    .TableauSupprimeLigne("Tableau_TVA", index)
                Next
                .TableauEffaceContenuLigne("Tableau_TVA", 2)

                .TableauEffaceContenuColonne("Tableau_Total", 2)
            End With
        End Sub

    End Class

End Namespace
