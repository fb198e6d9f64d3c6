Imports Lordaren.Core.Editions
Imports Lordaren.Elevage.Objets
Imports Lordaren.Facturation.Objets

Namespace Facturation.Editions.Documents.GaldeNia
    ''' <summary>
    ''' Service copy of an invoice title. It holds header fields, one row per article, one row per
    ''' VAT group, and a three-line total.
    ''' </summary>
    Friend NotInheritable Class Doc_DetailTitreGaldeNia
        Inherits LordarenWordDocument(Of Facture)

        ' Constructeurs.
        Public Sub New(ByVal nombreExemplaires As Integer)
            MyBase.New(nombreExemplaires)
        End Sub

        Public Overrides ReadOnly Property Description As String
            Get
                Return "Copie service d'un titre Chambre interdép. d'Quarelia"
            End Get
        End Property

        Protected Overrides Sub OnLoadingDocuments(e As GallaTor.Objets.Editions.LoadingDocumentsInteropEventArgs)
            If e Is Nothing Then
                Throw New ArgumentNullException(NameOf(e))
            End If

            MyBase.OnLoadingDocuments(e)
            e.ModeleFileName = Me.ModeleDirectory & "\Facturation\LANRANEX_DetailTitre.doc"

        End Sub

        Protected Overrides Sub OnDocumentBeginWriteData(e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of Facture, GallaTor.Office.Interop.WordDocument))
            If e Is Nothing Then
                Throw New ArgumentNullException(NameOf(e))
            End If

            MyBase.OnDocumentBeginWriteData(e)

            Dim objFacture As Facture = e.DataEntity
            Dim objPrestation As Prestation = objFacture.Prestation
            Dim strNumeroCheptel As String = objFacture.Tiers.FormattedNumeroTiers

            Dim objCheptel As Elevage.Objets.Belterex.Cheptel = Nothing

            ' Only a herd tiers is looked at as a Cheptel. Any other type, or a failed cast, keeps
            ' the invoice's own address.
            If objFacture.Tiers.NumeroTiers.TypeTiers = InterServices.Objets.TypeTiersEnum.Cheptel Then objCheptel = TryCast(objFacture.Tiers, Elevage.Objets.Belterex.Cheptel)

            Dim adrDestinataire As GallaTor.Objets.Core.IAdresse
            If objCheptel Is Nothing Then
                adrDestinataire = objFacture
            Else
                adrDestinataire = objCheptel.AdresseCourrier
            End If

            ' Recalcul des totaux de la facture.
            objFacture.RecalculTotaux()

            ' Détermination de la date d'édition.
            Dim datDateEdition As Date

            ' Reuses the date of the first receipt edition so that reprints keep it. Falls back to
            ' now when there is no receipt edition.
            If objFacture.EditionRecu Is Nothing Then
                datDateEdition = Date.Now
            Else
                datDateEdition = objFacture.EditionRecu.SuiviInitial.DateHeureEdition
            End If

            With e.Document

                ' Ecriture du numéro de facture.
                .FormFieldSetValue("NumFact", objFacture.LibelleNumeroOrdreComplet)

                ' Ecriture du numéro de commande.
                Dim objCommande As Commande = objFacture.Commande
                ' A placeholder is printed when there is no order, so the field is never left
                ' empty.
                If objCommande Is Nothing Then
                    .FormFieldSetValue("NumCommande", " - ")
                Else
                    .FormFieldSetValue("NumCommande", objCommande.LibelleNumeroCommandeComplet)
                End If

                ' Ecriture de la date de saisie de la facture.
                .FormFieldSetValue("DtSaisie", objFacture.DateCreation.ToShortDateString)

                ' Ecriture du numéro de la demande de facturation.
                Dim objDemandeFacturation As DemandeFacturation = objFacture.DemandeFacturation
                ' Without a billing request, both the number and the date get placeholders.
                If objDemandeFacturation Is Nothing Then
                    .FormFieldSetValue("NumDemFact", " - ")
                    .FormFieldSetValue("DtDemFact", "--/--/----")
                Else
                    .FormFieldSetValue("NumDemFact", objDemandeFacturation.LibelleNumeroDemandeComplet)
                    .FormFieldSetValue("DtDemFact", objDemandeFacturation.DateValidation.ToShortDateString)
                End If

                ' Ecriture de l'adresse de facturation.
                .FormFieldSetValue("NomEleveur", adrDestinataire.Destinataire1)
                .FormFieldSetValue("Adresse", adrDestinataire.AdresseSeuleFormatted.ToPrintString)
                .FormFieldSetValue("CPVille", adrDestinataire.CodePostalCommune)

                ' Ecriture de la date d'édition.
                .FormFieldSetValue("DtEdition", datDateEdition.ToShortDateString)

                ' Ecriture du Numéro du titre.
                .FormFieldSetValue("NumTitreComplet", objFacture.LibelleNumeroTitreComplet)

                ' Ecriture du numéro de tiers.
                .FormFieldSetValue("NumTiers", strNumeroCheptel)

                ' Ecriture du code Bellemex.
                If String.IsNullOrEmpty(objFacture.Tiers.CodeBellemex) Then
                    ' An empty value clears the field instead of printing empty brackets.
                    .FormFieldSetValue("NumCompta", "")
                Else
                    .FormFieldSetValue("NumCompta", "(" & objFacture.Tiers.CodeBellemex & ")")
                End If

                ' Ecriture du libellé de la facturation.
                .FormFieldSetValue("NomEleveurFact", objFacture.Destinataire1)
                .FormFieldSetValue("AdresseFact", objFacture.AdresseSeuleFormatted.ToPrintString)
                .FormFieldSetValue("CPVilleFact", objFacture.CodePostalCommune)

                ' Ecriture de la prestation de la facture.
                Dim strLibellePrestation As String = If(String.IsNullOrEmpty(objFacture.LibelleAnneeMoisCL), _
                                                      objPrestation.LibellePrestationForPrint, _
                                                      objPrestation.LibellePrestationForPrint & " - " & objFacture.LibelleAnneeMoisCL)
                ' The year-month suffix is added only when LibelleAnneeMoisCL is not empty.
                .FormFieldSetValue("TypeFact", strLibellePrestation)

                'Suppression des lignes dans les tableaux
                NettoyageTableaux(e.Document)

                '______________ Tableau Articles ______________
                ' Ajout des lignes dans le tableau des articles.
                If objFacture.Articles.Count > 1 Then .TableauAjouterLignesDessous("Tableau_Articles", 2, objFacture.Articles.Count - 1)
                ' Ajout des lignes dans le tableau des groupes de taux TVA.
                If objFacture.GroupesTva.Count > 1 Then .TableauAjouterLignesDessous("Tableau_TVA", 2, objFacture.GroupesTva.Count - 1)

                ' Ecriture du tableau des articles.
                Dim intIndex As Integer = 0
                ' One format for the whole column. If any article quantity has decimals, every row
                ' uses two decimals: for example, 3 and 1.5 print as 3.00 and 1.50. Otherwise no
                ' row has decimals.
                Dim strFormatQte As String = If(objFacture.Articles.NombreElementsContainsDecimales, "N2", "N0")
                ' After cleanup, row 2 is the only data row, and Count - 1 rows were added below
                ' it. Article n therefore goes to row 2 + n. For example, 4 articles fill rows 2
                ' to 5.
                For Each objArticle In objFacture.Articles
                    ' Indique le nombre d'éléments.
                    .TableauSetValeurCellule("Tableau_Articles", 2 + intIndex, 1, objArticle.NombreElement.ToCustomString(strFormatQte))

                    'Indique les observations, si renseignées.
                    If String.IsNullOrEmpty(objArticle.Observations) Or objFacture.CodeCategoriePrestation = "CLAIT" Then
                        .TableauSetValeurCellule("Tableau_Articles", 2 + intIndex, 2, objArticle.TarifArticleLibelle)
                    Else
                        ' Observations are appended in brackets unless they are empty. Category
                        ' CLAIT always gets the plain label.
                        .TableauSetValeurCellule("Tableau_Articles", 2 + intIndex, 2, ("{0}" & vbLf & "({1})").ToFormatInvariant(objArticle.TarifArticleLibelle, objArticle.Observations))
                    End If

                    ' Indique le tarif unitaire.
                    .TableauSetValeurCellule("Tableau_Articles", 2 + intIndex, 3, objArticle.TarifArticleMontantUnitHT.ToCurrencyString(2))

                    ' Indique le montant HT de la ligne.
                    .TableauSetValeurCellule("Tableau_Articles", 2 + intIndex, 4, objArticle.Net.HT.ToCurrencyString(2))

                    ' Indique le code TVA.
                    .TableauSetValeurCellule("Tableau_Articles", 2 + intIndex, 5, objArticle.TarifArticleCodeTva)

                    intIndex += 1
                Next

                ' Construit une liste
                Dim lstGroupeTva As New List(Of GroupeTva)
                ' The VAT groups are copied to a list and sorted with GroupeTva's own ordering.
                ' The rows then print in that order rather than in enumeration order.
                For Each kvpGroupeTva In objFacture.GroupesTva
                    lstGroupeTva.Add(kvpGroupeTva.Value)
                Next
                lstGroupeTva.Sort()

                ' Ecriture du tableau de ventilation de TVA.
                intIndex = 0
                ' VAT group n goes to row 2 + n, which matches the rows added earlier.
                For Each recGroupeTva In lstGroupeTva
                    .TableauSetValeurCellule("Tableau_TVA", 2 + intIndex, 1, recGroupeTva.CodeTva)
                    .TableauSetValeurCellule("Tableau_TVA", 2 + intIndex, 2, recGroupeTva.TotalHT.ToCurrencyString(2))
                    .TableauSetValeurCellule("Tableau_TVA", 2 + intIndex, 3, recGroupeTva.TauxTva.ToPourcentString(2))
                    .TableauSetValeurCellule("Tableau_TVA", 2 + intIndex, 4, recGroupeTva.TotalTva.ToCurrencyString(2))

                    intIndex += 1
                Next

                ' Ecriture du total du tableau.
                .TableauSetValeurCellule("Tableau_Total", 1, 2, objFacture.Net.HT.ToCurrencyString(2))
                ' Rows 1 to 3 of the total table hold HT, VAT and TTC in column 2.
                .TableauSetValeurCellule("Tableau_Total", 2, 2, objFacture.Net.Tva.ToCurrencyString(2))
                .TableauSetValeurCellule("Tableau_Total", 3, 2, objFacture.Net.Ttc.ToCurrencyString(2))

            End With

            ' Signalement de la prise en charge de cette phase du process.
            e.Handled = True

        End Sub

        Protected Overrides Sub OnDocumentResetWrittenData(e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of Facture, GallaTor.Office.Interop.WordDocument))
            If e Is Nothing Then
                Throw New ArgumentNullException(NameOf(e))
            End If

            MyBase.OnDocumentResetWrittenData(e)
            ' Removes the rows added by a previous write, so the template is back to one empty
            ' data row.
            NettoyageTableaux(e.Document)
            e.Handled = True
        End Sub

        ''' <summary>
        ''' Deletes rows from the last down to 3. Going backwards keeps the indexes of the remaining
        ''' rows valid. Row 2 is kept and emptied, because the next write extends from it. Column 2
        ''' of the total table is cleared as well.
        ''' </summary>
        Private Shared Sub NettoyageTableaux(doc As GallaTor.Office.Interop.WordDocument)

            ' suppression des lignes en trop dans les tableaux
            With doc

                '______________ Tableau Articles ______________
                ' Suppression des lignes du tableau des articles
                For i = .TableauNombreLignes("Tableau_Articles") To 3 Step -1
                    .TableauSupprimeLigne("Tableau_Articles", i)
                Next
                .TableauEffaceContenuLigne("Tableau_Articles", 2)

                '______________ Tableau TVA ______________
                ' Suppression des lignes du tableau des taux de TVA
                For i = .TableauNombreLignes("Tableau_TVA") To 3 Step -1
                    .TableauSupprimeLigne("Tableau_TVA", i)
                Next
                .TableauEffaceContenuLigne("Tableau_TVA", 2)

                '______________ Tableau Total ______________
                ' Nettoyage tableau total
                .TableauEffaceContenuColonne("Tableau_Total", 2)
            End With
        End Sub

    End Class
End Namespace
