' Prints a regional chamber receipt for one Facture into a Word template with form fields and
' three named tables. OnLoadingDocuments points at the fixed template. OnDocumentBeginWriteData
' recalculates the invoice totals and fills the header, address and payment fields. It then sizes
' the article and VAT tables to the invoice's counts and fills them row by row. NettoyageTableaux,
' called by the write and by OnDocumentResetWrittenData, brings the tables back to one blank data
' row and an empty totals column, so each fill starts from the template's layout.
Imports System.Collections.Generic
Imports GallaTor
Imports GallaTor.Extensions
Imports GallaTor.Objets
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Editions
Imports GallaTor.Office.Interop
Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.Core.Editions
Imports Lordaren.Facturation.Objets
Imports Lordaren.InterServices.Objets

Namespace Editions.Documents.Quarelia

    Friend NotInheritable Class Doc_Recu
        Inherits LordarenWordDocument(Of Facture)

        Public Sub New(nombreExemplaires As Integer)
            MyBase.New(nombreExemplaires)
        End Sub

        Public Overrides ReadOnly Property Description As String
            Get
                Return "Reçu Chambre Régionale"
            End Get
        End Property

        Protected Overrides Sub OnLoadingDocuments(e As LoadingDocumentsInteropEventArgs)
            MyBase.OnLoadingDocuments(e)

            If e Is Nothing Then Throw New ArgumentNullException(NameOf(e))

            e.ModeleFileName = ModeleDirectory & "\Facturation\DALROLOR_Recu.doc"
        End Sub

        Protected Overrides Sub OnDocumentBeginWriteData(ByVal e As DocumentWriteDataEventArgs(Of Facture, WordDocument))
            MyBase.OnDocumentBeginWriteData(e)
            If e Is Nothing Then Throw New ArgumentNullException(NameOf(e))

            Dim Fact As Facture = e.DataEntity
            Dim prestationFacture = Fact.Prestation
            Dim numTiers As String
            Dim cheptelTiers As Cheptel = Nothing
            Dim adr As IAdresse
            Dim libelleRecu As String
            Dim PaiementLigne As Paiement
            Dim nbrePrecision As Integer

            numTiers = Fact.Tiers.FormattedNumeroTiers
            ' A holder that is a cheptel gets its mailing address printed; any other holder, or a
            ' failed cast, falls back to the invoice's own address, which Facture supplies as an
            ' IAdresse.
            If Fact.Tiers.NumeroTiers.TypeTiers = TypeTiersEnum.Cheptel Then cheptelTiers = TryCast(Fact.Tiers, Cheptel)

            If cheptelTiers Is Nothing Then
                adr = Fact
            Else
                adr = cheptelTiers.AdresseCourrier
            End If

            ' Totals are recomputed before any amount is read, so the article, VAT and total
            ' tables agree with the current lines.
            Fact.RecalculTotaux()

            Dim dateEdition As Date
            ' A receipt already printed keeps the date of its first edition; only a first print
            ' uses the current date.
            If Fact.EditionRecu Is Nothing Then
                dateEdition = Date.Now
            Else
                dateEdition = Fact.EditionRecu.SuiviInitial.DateHeureEdition
            End If

            With e.Document
                .FormFieldSetValue("NumRecu", Fact.LibelleNumeroOrdreComplet)

                Dim commandeFacture = Fact.Commande

                If commandeFacture Is Nothing Then
                    ' Invoices without an order show a dash placeholder.
                    .FormFieldSetValue("NumCommande", " - ")
                Else
                    .FormFieldSetValue("NumCommande", commandeFacture.LibelleNumeroCommandeComplet)
                End If


                .FormFieldSetValue("DtSaisie", Fact.DateCreation.ToShortDateString())
                .FormFieldSetValue("NomEleveur", adr.Destinataire1)
                .FormFieldSetValue("Adresse", adr.AdresseSeuleFormatted.ToPrintString)
                .FormFieldSetValue("CPVille", adr.CodePostalCommune)
                .FormFieldSetValue("DtEdition", dateEdition.ToShortDateString())
                .FormFieldSetValue("NumTiers", numTiers)

                ' The accounting code is shown in parentheses, or left blank when there is none.
                If String.IsNullOrEmpty(Fact.Tiers.CodeBellemex) Then
                    .FormFieldSetValue("NumCompta", "")
                Else
                    .FormFieldSetValue("NumCompta", "(" & Fact.Tiers.CodeBellemex & ")")
                End If


                ' The Fact fields carry the invoice's billing address, which may differ from the
                ' cheptel mailing address printed above.
                .FormFieldSetValue("NomEleveurFact", Fact.Destinataire1)
                .FormFieldSetValue("AdresseFact", Fact.AdresseSeuleFormatted.ToPrintString)
                .FormFieldSetValue("CPVilleFact", Fact.CodePostalCommune)


                ' The receipt title is the service label, followed by the invoice's year-month
                ' label when it has one.
                If String.IsNullOrEmpty(Fact.LibelleAnneeMoisCL) Then
                    libelleRecu = prestationFacture.LibellePrestationForPrint
                Else
                    libelleRecu = prestationFacture.LibellePrestationForPrint & " - " & Fact.LibelleAnneeMoisCL
                End If

                .FormFieldSetValue("TypeRecu", libelleRecu)

                ' Only the first payment is printed; when that entry is Nothing the payment date
                ' and mode fields are not set.
                PaiementLigne = Fact.Paiements(0)
                If PaiementLigne IsNot Nothing Then
                    .FormFieldSetValue("DtPaiement", PaiementLigne.DatePaiement.ToShortDateString())
                    .FormFieldSetValue("ModePaiement", PaiementLigne.LibelleTypePaiement)
                End If

                ' Rows left by an earlier fill are removed first, so the additions below count
                ' from the template's single data row 2. For n lines, n - 1 rows are added below
                ' row 2; for example, 3 articles fill rows 2 to 4.
                NettoyageTableaux(e.Document)

                ' Tableaux
                If Fact.Articles.Count > 1 Then .TableauAjouterLignesDessous("Tableau_Articles", 2, Fact.Articles.Count - 1)
                ' The VAT table grows the same way, with one extra row per group beyond the first.
                If Fact.GroupesTva.Count > 1 Then .TableauAjouterLignesDessous("Tableau_TVA", 2, Fact.GroupesTva.Count - 1)


                ' les quantités sont affichées avec 2 décimales si la facture contient des articles avec des décimales, sinon sans décimale
                nbrePrecision = If(Fact.Articles.NombreElementsContainsDecimales, 2, 0)

                ' Row 2 + i holds the i-th article; the columns are quantity, label, unit price
                ' HT, net HT and VAT code.
                Dim i = 0
                For Each ligneArticle As Article In Fact.Articles
                    .TableauSetValeurCellule("Tableau_Articles", 2 + i, 1, ligneArticle.NombreElement.ToCustomString($"N{nbrePrecision}"))
                    ' Observations go on a second line in parentheses, except when empty or when
                    ' the invoice's category code is CLAIT, which shows the bare label.
                    If String.IsNullOrEmpty(ligneArticle.Observations) Or Fact.CodeCategoriePrestation = "CLAIT" Then
                        .TableauSetValeurCellule("Tableau_Articles", 2 + i, 2, ligneArticle.TarifArticleLibelle)
                    Else
                        .TableauSetValeurCellule("Tableau_Articles", 2 + i, 2, ("{0}" & Environment.NewLine & "({1})").ToFormatInvariant(ligneArticle.TarifArticleLibelle, ligneArticle.Observations))
                    End If
                    .TableauSetValeurCellule("Tableau_Articles", 2 + i, 3, ligneArticle.TarifArticleMontantUnitHT.ToCurrencyString(2))
                    .TableauSetValeurCellule("Tableau_Articles", 2 + i, 4, ligneArticle.Net.HT.ToCurrencyString(2))
                    .TableauSetValeurCellule("Tableau_Articles", 2 + i, 5, ligneArticle.TarifArticleCodeTva)

                    i += 1
                Next

                ' Remplissage de la table de tva
                Dim listeTva As New List(Of GroupeTva)
                ' The VAT groups are taken from the dictionary values and sorted with GroupeTva's
                ' own ordering, so row order does not follow the dictionary's enumeration.
                For Each item In Fact.GroupesTva
                    listeTva.Add(item.Value)
                Next
                listeTva.Sort()

                i = 0
                For Each tva In listeTva
                    .TableauSetValeurCellule("Tableau_TVA", 2 + i, 1, tva.CodeTva)
                    .TableauSetValeurCellule("Tableau_TVA", 2 + i, 2, tva.TotalHT.ToCurrencyString(2))
                    .TableauSetValeurCellule("Tableau_TVA", 2 + i, 3, tva.TauxTva.ToPourcentString(2))
                    .TableauSetValeurCellule("Tableau_TVA", 2 + i, 4, tva.TotalTva.ToCurrencyString(2))
                    i += 1
                Next

                ' Tableau_Total rows 1 to 3 receive net HT, VAT and TTC in column 2, the same
                ' column NettoyageTableaux clears.
                .TableauSetValeurCellule("Tableau_Total", 1, 2, Fact.Net.HT.ToCurrencyString(2))
                .TableauSetValeurCellule("Tableau_Total", 2, 2, Fact.Net.Tva.ToCurrencyString(2))
                .TableauSetValeurCellule("Tableau_Total", 3, 2, Fact.Net.Ttc.ToCurrencyString(2))
            End With

            e.Handled = True
        End Sub

        Protected Overrides Sub OnDocumentResetWrittenData(e As DocumentWriteDataEventArgs(Of Facture, WordDocument))
            MyBase.OnDocumentResetWrittenData(e)
            If e Is Nothing Then Throw New ArgumentNullException(NameOf(e))

            ' Reset returns the tables to template shape so that a later write can add rows again
            ' from row 2.
            NettoyageTableaux(e.Document)
            e.Handled = True
        End Sub

        ''' <summary>
        ''' Rows are deleted from the last one down to row 3, so each deletion leaves the rows still
        ''' to visit at their indices; with fewer than three rows the loop does nothing. Row 2 is
        ''' kept but emptied, and only column 2 of the totals table is cleared.
        ''' </summary>
        Private Shared Sub NettoyageTableaux(doc As WordDocument)
            With doc
                ' Suppression des éventuelles lignes additionnelles des tableaux d'articles
                For i = .TableauNombreLignes("Tableau_Articles") To 3 Step -1
                    .TableauSupprimeLigne("Tableau_Articles", i)
                Next
                .TableauEffaceContenuLigne("Tableau_Articles", 2)

                ' Tableau TVA
                For i = .TableauNombreLignes("Tableau_TVA") To 3 Step -1
                    .TableauSupprimeLigne("Tableau_TVA", i)
                Next
                .TableauEffaceContenuLigne("Tableau_TVA", 2)


                .TableauEffaceContenuColonne("Tableau_Total", 2)
            End With
        End Sub

    End Class

End Namespace
