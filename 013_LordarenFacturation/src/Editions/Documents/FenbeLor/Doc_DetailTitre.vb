' Fills a Word template with a detailed copy of one invoice: header fields, an articles table, a
' VAT table and a totals table. OnDocumentBeginWriteData first clears the tables back to a single
' data row. It then adds one row for each extra article or VAT group and writes the cells by row
' index. OnDocumentResetWrittenData runs the same clean-up through NettoyageTableaux, so every
' write starts from a two-row table whatever was written before. The mailing address comes from
' the Cheptel when the tiers is one, and otherwise from the invoice itself.
Imports GallaTor.Extensions
Imports Lordaren.Core.Editions

Namespace Editions.Documents.FenbeLor

    ''' <summary>
    ''' Document de détail d'un titre Chambre de région.
    ''' </summary>
    Friend NotInheritable Class Doc_DetailTitre
        Inherits LordarenWordDocument(Of Objets.Facture)


        Public Sub New(nombreExemplaires As Integer)
            MyBase.New(nombreExemplaires)
        End Sub


        Public Overrides ReadOnly Property Description As String
            Get
                Return "Copie service d'un titre Chambre de région"
            End Get
        End Property

        Protected Overrides Sub OnLoadingDocuments(e As GallaTor.Objets.Editions.LoadingDocumentsInteropEventArgs)
            If (e Is Nothing) Then
                Throw New ArgumentNullException("e")
            End If

            MyBase.OnLoadingDocuments(e)

            ' Nom du document
            e.ModeleFileName = Me.ModeleDirectory & "\Facturation\CARAE_DetailTitre.doc"
        End Sub

        Protected Overrides Sub OnDocumentBeginWriteData(e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of Objets.Facture, GallaTor.Office.Interop.WordDocument))
            If (e Is Nothing) Then
                Throw New ArgumentNullException("e")
            End If

            MyBase.OnDocumentBeginWriteData(e)

            ' Ecriture normale du document
            Dim Facture = e.DataEntity
            Dim Prestation = Facture.Prestation
            Dim DtEdition As Date
            Dim Cheptel As Lordaren.Elevage.Objets.Belterex.Cheptel = Nothing
            Dim Adresse As GallaTor.Objets.Core.IAdresse
            Dim LibelleCheptel As String = Facture.Tiers.FormattedNumeroTiers
            Dim typeFact As String

            ' The Cheptel's mailing address is used only when the tiers is typed Cheptel and the
            ' cast succeeds. Otherwise the invoice is read as an IAdresse, and DirectCast throws
            ' if it does not implement that interface.
            If Facture.Tiers.NumeroTiers.TypeTiers = InterServices.Objets.TypeTiersEnum.Cheptel Then
                Cheptel = TryCast(Facture.Tiers, Lordaren.Elevage.Objets.Belterex.Cheptel)
            End If

            Adresse = If(Cheptel Is Nothing, DirectCast(Facture, GallaTor.Objets.Core.IAdresse), Cheptel.AdresseCourrier)

            ' This is called before any total or VAT group is read, so the tables below print the
            ' values it leaves on the invoice.
            Facture.RecalculTotaux()

            ' Date d'édition du reçu
            DtEdition = If(Facture.EditionRecu Is Nothing,
                           Date.Now,
                           Facture.EditionRecu.SuiviInitial.DateHeureEdition)

            ' Zone de texte
            With e.Document
                .FormFieldSetValue("NumFact", Facture.LibelleNumeroOrdreComplet)   ' Numéro de la facture
                Dim Commande As Objets.Commande = Facture.Commande

                ' A missing order prints " - " instead of reading a property of Nothing. A missing
                ' billing request is handled the same way below, with "--/--/----" in place of its
                ' date.
                If (Commande Is Nothing) Then
                    .FormFieldSetValue("NumCommande", " - ")     ' Numéro commande
                Else
                    .FormFieldSetValue("NumCommande", Commande.LibelleNumeroCommandeComplet)
                End If

                .FormFieldSetValue("DtSaisie", Facture.DateCreation.ToShortDateString)     ' Date de saisie

                Dim DemFact As Objets.DemandeFacturation = Facture.DemandeFacturation

                If (DemFact Is Nothing) Then
                    .FormFieldSetValue("NumDemFact", " - ")     ' Numéro Demande de facturation
                    .FormFieldSetValue("DtDemFact", "--/--/----") ' Date validation de la Demande de facturation
                Else
                    .FormFieldSetValue("NumDemFact", DemFact.LibelleNumeroDemandeComplet)     ' Numéro Demande de facturation
                    .FormFieldSetValue("DtDemFact", DemFact.DateValidation.ToShortDateString) ' Date validation de la Demande de facturation
                End If
                .FormFieldSetValue("NomEleveur", Adresse.Destinataire1)     ' Nom & Prénom de l'éleveur
                .FormFieldSetValue("Adresse", Adresse.AdresseSeuleFormatted.ToPrintString)         ' Adresse
                .FormFieldSetValue("CPVille", Adresse.CodePostalCommune)    ' CP / Ville
                .FormFieldSetValue("DtEdition", DtEdition.ToShortDateString)       ' Date d'édition du reçu
                .FormFieldSetValue("NumTitreComplet", Facture.LibelleNumeroTitreComplet)   ' Numéro du titre Chambre de Région
                .FormFieldSetValue("NumTiers", LibelleCheptel)             ' Numéro de décenteur

                ' An empty Bellemex code prints nothing rather than "()".
                If String.IsNullOrEmpty(Facture.Tiers.CodeBellemex) Then
                    .FormFieldSetValue("NumCompta", "")
                Else
                    .FormFieldSetValue("NumCompta", "(" & Facture.Tiers.CodeBellemex & ")") ' Code Bellemex
                End If

                .FormFieldSetValue("NomEleveurFact", Facture.Destinataire1)    ' Nom & Prénom de l'éleveur
                .FormFieldSetValue("AdresseFact", Facture.AdresseSeuleFormatted.ToPrintString)        ' Adresse
                .FormFieldSetValue("CPVilleFact", Facture.CodePostalCommune)   ' CP / Ville

                ' With an empty LibelleAnneeMoisCL only the prestation label prints. Otherwise a "
                ' - " and the period label are appended after it.
                typeFact = If(String.IsNullOrEmpty(Facture.LibelleAnneeMoisCL), Prestation.LibellePrestationForPrint, String.Concat(Prestation.LibellePrestationForPrint, " - ", Facture.LibelleAnneeMoisCL))
                .FormFieldSetValue("TypeFact", typeFact)                   ' Type de facture

                ' Nettoyage des tableaux
                NettoyageTableaux(e.Document)

                ' Calcul du nombre de lignes supplémentaires
                If Facture.Articles.Count > 1 Then
                    ' After clean-up only rows 1 and 2 remain, and data starts at row 2. For
                    ' example, 3 articles add 2 rows below row 2, and the data fills rows 2 to 4.
                    ' With 0 or 1 article nothing is added, and row 2 stays blank or holds the
                    ' single article.
                    .TableauAjouterLignesDessous("Tableau_Articles", 2, Facture.Articles.Count - 1)
                End If

                If Facture.GroupesTva.Count > 1 Then
                    .TableauAjouterLignesDessous("Tableau_TVA", 2, Facture.GroupesTva.Count - 1)
                End If

                ' Remplissage des articles
                Dim i As Integer = 0
                ' The number format is chosen once from the whole collection, so every row of the
                ' count column uses N2 or every row uses N0.
                Dim Format As String = If(Facture.Articles.NombreElementsContainsDecimales, "N2", "N0")

                For Each Article In Facture.Articles
                    .TableauSetValeurCellule("Tableau_Articles", 2 + i, 1, Article.NombreElement.ToCustomString(Format))
                    ' Observations are added on a second line in brackets, unless they are empty
                    ' or the prestation category is "CLAIT". In those cases only the tariff label
                    ' is printed.
                    If String.IsNullOrEmpty(Article.Observations) Or Facture.CodeCategoriePrestation = "CLAIT" Then
                        .TableauSetValeurCellule("Tableau_Articles", 2 + i, 2, Article.TarifArticleLibelle)
                    Else
                        .TableauSetValeurCellule("Tableau_Articles", 2 + i, 2, ("{0}" & vbCrLf & "({1})").ToFormatInvariant(Article.TarifArticleLibelle, Article.Observations))
                    End If

                    .TableauSetValeurCellule("Tableau_Articles", 2 + i, 3, Article.TarifArticleMontantUnitHT.ToCurrencyString)
                    .TableauSetValeurCellule("Tableau_Articles", 2 + i, 4, Article.Net.HT.ToCurrencyString)
                    .TableauSetValeurCellule("Tableau_Articles", 2 + i, 5, Article.TarifArticleCodeTva)

                    i += 1
                Next Article

                ' Remplissage du tableau TVA

                Dim LstGroupesTva As List(Of Objets.GroupeTva) = New List(Of Objets.GroupeTva)

                ' The VAT groups are held as key/value pairs. Their values are copied into a list
                ' and sorted by GroupeTva's own ordering, so the printed row order does not depend
                ' on the order of the keys.
                For Each Paire As KeyValuePair(Of Integer, Objets.GroupeTva) In Facture.GroupesTva
                    LstGroupesTva.Add(Paire.Value)
                Next Paire

                LstGroupesTva.Sort()
                i = 0


                For Each GpTva In LstGroupesTva

                    .TableauSetValeurCellule("Tableau_TVA", 2 + i, 1, GpTva.CodeTva)
                    .TableauSetValeurCellule("Tableau_TVA", 2 + i, 2, GpTva.TotalHT.ToCurrencyString)
                    .TableauSetValeurCellule("Tableau_TVA", 2 + i, 3, GpTva.TauxTva.ToPourcentString)
                    .TableauSetValeurCellule("Tableau_TVA", 2 + i, 4, GpTva.TotalTva.ToCurrencyString)

                    i += 1

                Next GpTva

                ' Remplissage du tableau Total
                .TableauSetValeurCellule("Tableau_Total", 1, 2, Facture.Net.HT.ToCurrencyString)
                ' The three rows of column 2 hold the net HT, VAT and TTC amounts.
                ' NettoyageTableaux clears this column before the next write.
                .TableauSetValeurCellule("Tableau_Total", 2, 2, Facture.Net.Tva.ToCurrencyString)
                .TableauSetValeurCellule("Tableau_Total", 3, 2, Facture.Net.Ttc.ToCurrencyString)
            End With 'e.Document

            ' On marque l'evènement comme traité
            e.Handled = True
        End Sub

        Protected Overrides Sub OnDocumentResetWrittenData(e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of Objets.Facture, GallaTor.Office.Interop.WordDocument))
            If (e Is Nothing) Then
                Throw New ArgumentNullException("e")
            End If

            ' The reset clears the tables through the same routine used before writing, so a
            ' template handed back does not keep rows from the previous invoice.
            MyBase.OnDocumentResetWrittenData(e)

            ' Nettoyage des tableaux
            NettoyageTableaux(e.Document)

            ' et voilà du travail
            e.Handled = True
        End Sub

        ''' <summary>
        ''' Rows are deleted from the last one down to row 3, so the indices still to be deleted do
        ''' not shift as rows are removed. Row 2 is then emptied and row 1 is not touched, which
        ''' leaves each table as a first row plus one blank data row.
        ''' </summary>
        Private Shared Sub NettoyageTableaux(doc As GallaTor.Office.Interop.WordDocument)
            With doc
                For i As Integer = .TableauNombreLignes("Tableau_Articles") To 3 Step -1
                    .TableauSupprimeLigne("Tableau_Articles", i)
                Next i
                .TableauEffaceContenuLigne("Tableau_Articles", 2)

                For i As Integer = .TableauNombreLignes("Tableau_TVA") To 3 Step -1
                    .TableauSupprimeLigne("Tableau_TVA", i)
                Next i
                .TableauEffaceContenuLigne("Tableau_TVA", 2)

                .TableauEffaceContenuColonne("Tableau_Total", 2)
            End With
        End Sub

    End Class
End Namespace
