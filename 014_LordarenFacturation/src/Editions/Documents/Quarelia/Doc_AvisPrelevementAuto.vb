' Fills a direct-debit notice from a Facture. Invoices with a non-zero discount rate are cancelled
' before anything is written. The mailing address is the Cheptel's courier address when the tiers
' is a Cheptel, and the invoice's own address otherwise; the invoice addressee is printed
' separately. After RecalculTotaux, the Articles and TVA tables are filled straight from the
' invoice's Articles and GroupesTva, and the totals from its Net. NettoyageTableaux resets the
' tables to a header plus one empty row before each write and on reset.
Imports GallaTor.Extensions
Imports Lordaren.Facturation.Objets
Imports GallaTor.Office.Interop

Namespace Editions.Documents.Quarelia
    Friend NotInheritable Class Doc_AvisPrelevementAuto
        Inherits Lordaren.Core.Editions.LordarenWordDocument(Of Facture)

        Public Sub New(ByVal nombreExemplaires As Integer)
            MyBase.New(nombreExemplaires)
        End Sub

        Public Overrides ReadOnly Property Description As String
            Get
                Return "Avis de prélèvement Chambre Régionale"
            End Get
        End Property

        Protected Overrides Sub OnLoadingDocuments(e As GallaTor.Objets.Editions.LoadingDocumentsInteropEventArgs)
            MyBase.OnLoadingDocuments(e)

            If e Is Nothing Then
                Throw New ArgumentNullException(NameOf(e))
            End If

            ' Affectation du fichier modèle
            e.ModeleFileName = Me.ModeleDirectory + "\Facturation\DALROLOR_Avis de prelevement.doc"
        End Sub

        Protected Overrides Sub OnDocumentBeginWriteData(e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of Facture, WordDocument))

            MyBase.OnDocumentBeginWriteData(e)

            If e Is Nothing Then
                Throw New ArgumentNullException(NameOf(e))
            End If

            Dim f As Facture = e.DataEntity
            Dim prestation As Prestation = f.Prestation

            ' Cancel and Handled are both set and the method returns, so the document is left
            ' untouched.
            If f.TauxRemiseFacture <> 0 Then
                ' Pas de tva ni de remise pour les titre de Presta
                e.Cancel = True
                e.Handled = True
                Return
            End If

            Dim edition As Date
            Dim numeroTiers As String = f.Tiers.FormattedNumeroTiers

            Dim cheptel As Elevage.Objets.Belterex.Cheptel = Nothing
            ' TryCast returns Nothing when the tiers object is not a Belterex Cheptel even though
            ' its type says Cheptel. In that case the invoice address is used instead.
            If f.Tiers.NumeroTiers.TypeTiers = InterServices.Objets.TypeTiersEnum.Cheptel Then
                cheptel = TryCast(f.Tiers, Elevage.Objets.Belterex.Cheptel)
            End If
            ' The invoice itself is used as an IAdresse when no Cheptel courier address is
            ' available.
            Dim infoAdresse As GallaTor.Objets.Core.IAdresse = If(cheptel Is Nothing, CType(f, GallaTor.Objets.Core.IAdresse), cheptel.AdresseCourrier)

            ' Totals are recalculated before GroupesTva and Net are read for the tables.
            f.RecalculTotaux()

            ' An invoice that has never been printed as a notice shows the current date and time
            ' instead of a stored edition date.
            edition = If(f.EditionAvisPrelevement Is Nothing, Date.Now, f.EditionAvisPrelevement.SuiviInitial.DateHeureEdition)

            With e.Document
                .FormFieldSetValue("NumAvis", f.LibelleNumeroOrdreComplet)
                .FormFieldSetValue("NumTitre", f.LibelleNumeroTitreComplet)
                Dim c = f.Commande
                If c Is Nothing Then
                    ' " - " is shown when the invoice has no order.
                    .FormFieldSetValue("NumCommande", " - ")
                Else
                    .FormFieldSetValue("NumCommande", c.LibelleNumeroCommandeComplet)
                End If

                .FormFieldSetValue("DtSaisie", f.DateCreation.ToShortDateString)
                .FormFieldSetValue("NomEleveur", infoAdresse.Destinataire1)
                .FormFieldSetValue("Adresse", infoAdresse.AdresseSeuleFormatted.ToPrintString)
                .FormFieldSetValue("CPVille", infoAdresse.CodePostalCommune)
                .FormFieldSetValue("DtEdition", edition.ToShortDateString)
                .FormFieldSetValue("NumTiers", numeroTiers)
                ' NumCompta is either empty or the accounting code in parentheses.
                If String.IsNullOrEmpty(f.Tiers.CodeBellemex) Then
                    .FormFieldSetValue("NumCompta", "")
                Else
                    .FormFieldSetValue("NumCompta", "(" + f.Tiers.CodeBellemex + ")")
                End If

                ' Le destinataire de la facture peut etre différent de l'adresse d'envoi
                .FormFieldSetValue("NomEleveurFact", f.Destinataire1)
                .FormFieldSetValue("AdresseFact", f.AdresseSeuleFormatted.ToPrintString)
                .FormFieldSetValue("CPVilleFact", f.CodePostalCommune)

                ' The label is chosen in four cases. With no Prestation and an empty month label
                ' it prints " "; with no Prestation and month label M it prints M. With a
                ' Prestation P and an empty month label it prints P's print label; with both it
                ' prints "P's label - M".
                Dim libellePrestation As String = If(prestation Is Nothing, If(String.IsNullOrEmpty(f.LibelleAnneeMoisCL), " ", f.LibelleAnneeMoisCL), If(String.IsNullOrEmpty(f.LibelleAnneeMoisCL), prestation.LibellePrestationForPrint, prestation.LibellePrestationForPrint + " - " + f.LibelleAnneeMoisCL))
                .FormFieldSetValue("TypeAvis", libellePrestation)
                ' The due date is read from DemandeFacturation without a null check, so that
                ' object must be set.
                .FormFieldSetValue("DtEcheance", f.DemandeFacturation.DateReglement.ToShortDateString)

                'ajout de l'adhésion au prélèvement en clair si besoin
                If f.AdhesionPrelevement IsNot Nothing Then
                    ' Prints the bank name and the full RIB ending with a period, or a lone "."
                    ' when there is no adhesion.
                    .FormFieldSetValue("InfoBanque", f.AdhesionPrelevement.NomBanque + " n° " + f.AdhesionPrelevement.RibComplet + ".")
                Else
                    .FormFieldSetValue("InfoBanque", ".")
                End If
                'ajout du contrôle laitier
                Dim controleurLaitier As String = " "
                ' The controller line appears only when SecteurCL is set, the Prestation category
                ' is "CLAIT" and the sector exists. SecteurExists is checked before GetSecteur. In
                ' every other case the field gets a single space.
                If Not String.IsNullOrEmpty(f.SecteurCL) Then
                    If prestation IsNot Nothing Then
                        If prestation.CodeCategorie = "CLAIT" Then
                            Dim sec As Elevage.Objets.Belterex.Secteur = Nothing
                            If Elevage.Objets.Belterex.Secteur.SecteurExists(f.SecteurCL) Then
                                sec = Elevage.Objets.Belterex.Secteur.GetSecteur(f.SecteurCL)
                            End If
                            If sec IsNot Nothing Then
                                controleurLaitier = "Votre contrôleur laitier : " + sec.NumeroSecteur + " - " + sec.NomControleur
                            End If
                        End If
                    End If
                End If

                .FormFieldSetValue("ControleurLaitier", controleurLaitier)

                ' On supprime toute ligne du tableau autre que la première
                NettoyageTableaux(e.Document)

                ' Ajout des lignes manquantes dans le tableau Articles
                If f.Articles.Count > 1 Then
                    ' Row 2 survives cleaning, so Count − 1 rows are added below it. For example,
                    ' 4 articles give rows 2 to 5.
                    .TableauAjouterLignesDessous("Tableau_Articles", 2, f.Articles.Count - 1)
                End If

                ' Ajout des lignes manquantes dans le tableau TVA
                If f.GroupesTva.Count > 1 Then
                    .TableauAjouterLignesDessous("Tableau_TVA", 2, f.GroupesTva.Count - 1)
                End If
                Dim i As Integer = 0
                ' Two decimals are used when any article quantity has a fractional part; otherwise
                ' none are shown.
                Dim formatString As String = If(f.Articles.NombreElementsContainsDecimales, "N2", "N0")
                For Each article As Article In f.Articles
                    ' On remplit le tableau !
                    .TableauSetValeurCellule("Tableau_Articles", 2 + i, 1, article.NombreElement.ToCustomString(formatString))
                    ' Or evaluates both operands. For invoices in category "CLAIT", observations
                    ' are never shown.
                    If String.IsNullOrEmpty(article.Observations) Or f.CodeCategoriePrestation = "CLAIT" Then
                        .TableauSetValeurCellule("Tableau_Articles", 2 + i, 2, article.TarifArticleLibelle)
                    Else
                        ' The observation goes on a new line, separated by a line feed, and is
                        ' wrapped in parentheses.
                        .TableauSetValeurCellule("Tableau_Articles", 2 + i, 2, ("{0}" + vbLf + "({1})").ToFormatInvariant(CObj(article.TarifArticleLibelle), article.Observations))
                    End If
                    .TableauSetValeurCellule("Tableau_Articles", 2 + i, 3, article.TarifArticleMontantUnitHT.ToCurrencyString)
                    .TableauSetValeurCellule("Tableau_Articles", 2 + i, 4, article.Net.HT.ToCurrencyString)
                    ' The VAT code comes from the article's own tariff, not from a lookup in
                    ' GroupesTva.
                    .TableauSetValeurCellule("Tableau_Articles", 2 + i, 5, article.TarifArticleCodeTva)

                    i += 1
                Next

                Dim listeGroupesTva As New List(Of GroupeTva)
                For Each o As KeyValuePair(Of Integer, GroupeTva) In f.GroupesTva
                    listeGroupesTva.Add(o.Value)
                Next
                ' The groups are sorted by GroupeTva's own comparison before being written to the
                ' TVA table.
                listeGroupesTva.Sort()

                i = 0
                For Each groupeTva As GroupeTva In listeGroupesTva
                    .TableauSetValeurCellule("Tableau_TVA", 2 + i, 1, groupeTva.CodeTva)
                    .TableauSetValeurCellule("Tableau_TVA", 2 + i, 2, groupeTva.TotalHT.ToCurrencyString)
                    .TableauSetValeurCellule("Tableau_TVA", 2 + i, 3, groupeTva.TauxTva.ToPourcentString)
                    .TableauSetValeurCellule("Tableau_TVA", 2 + i, 4, groupeTva.TotalTva.ToCurrencyString)
                    i += 1
                Next

                ' These are the invoice's Net totals after RecalculTotaux: HT, VAT and TTC in rows
                ' 1 to 3.
                .TableauSetValeurCellule("Tableau_Total", 1, 2, f.Net.HT.ToCurrencyString)
                .TableauSetValeurCellule("Tableau_Total", 2, 2, f.Net.Tva.ToCurrencyString)
                .TableauSetValeurCellule("Tableau_Total", 3, 2, f.Net.Ttc.ToCurrencyString)

            End With

            e.Handled = True

        End Sub

        ''' <summary>
        ''' Only the tables are cleared; form fields are overwritten by the next write.
        ''' </summary>
        Protected Overrides Sub OnDocumentResetWrittenData(e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of Facture, WordDocument))

            MyBase.OnDocumentResetWrittenData(e)

            If e Is Nothing Then
                Throw New ArgumentNullException(NameOf(e))
            End If

            ' On supprime toute ligne du tableau autre que la première
            NettoyageTableaux(e.Document)

            e.Handled = True
        End Sub

        ''' <summary>
        ''' Rows are deleted bottom-up from the last one to row 3, so the remaining indexes stay
        ''' valid. Row 2 is emptied and kept as the row that new rows are inserted under, and the
        ''' totals column is cleared.
        ''' </summary>
        Private Shared Sub NettoyageTableaux(ByVal doc As WordDocument)

            With doc
                ' Effacement des lignes non utilisées du tableau Articles
                Dim i As Integer = .TableauNombreLignes("Tableau_Articles")
                While i >= 3
                    .TableauSupprimeLigne("Tableau_Articles", i)
                    i -= 1
                End While
                .TableauEffaceContenuLigne("Tableau_Articles", 2)

                ' Effacement des lignes non utilisées du tableau TVA
                i = .TableauNombreLignes("Tableau_TVA")
                While i >= 3
                    .TableauSupprimeLigne("Tableau_TVA", i)
                    i -= 1
                End While
                .TableauEffaceContenuLigne("Tableau_TVA", 2)

                ' Annulation totaux
                .TableauEffaceContenuColonne("Tableau_Total", 2)
            End With

        End Sub

    End Class
End Namespace
