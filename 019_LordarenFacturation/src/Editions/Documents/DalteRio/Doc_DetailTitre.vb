Option Strict On
Option Explicit On
Option Infer Off

Imports GallaTor.Objets.Editions
Imports GallaTor.Office.Interop
Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.Facturation.Objets

Namespace Editions.Documents.DalteRio

  ''' <summary>
  ''' Service copy of the invoice behind a title, printed from the EDE_DetailTitre.doc template:
  ''' the invoice, order and billing request numbers, the addressee, then the articles, VAT and
  ''' totals tables (one data row each in the template, grown to the invoice's lines).
  ''' </summary>
  Friend NotInheritable Class Doc_DetailTitre
    Inherits Core.Editions.LordarenWordDocument(Of Facture)

    Public Sub New(ByVal nombreExemplaires As Integer)
      MyBase.New(nombreExemplaires)
    End Sub

    Public Overrides ReadOnly Property Description() As String
      Get
        Return "Copie service d'un titre - Service Elevage"
      End Get
    End Property

    Protected Overrides Sub OnLoadingDocuments(e As LoadingDocumentsInteropEventArgs)
      If e Is Nothing Then Throw New ArgumentNullException("e")
      MyBase.OnLoadingDocuments(e)
      e.ModeleFileName = ModeleDirectory & "\Facturation\EDE_DetailTitre.doc"
    End Sub

    Protected Overrides Sub OnDocumentBeginWriteData(e As DocumentWriteDataEventArgs(Of Facture, WordDocument))
      If e Is Nothing Then Throw New ArgumentNullException("e")
      MyBase.OnDocumentBeginWriteData(e)

      Dim facture As Facture = e.DataEntity
      Dim elevage As Cheptel = Nothing
      ' Only a tiers whose identifier type is Cheptel is cast; for any other tiers, or a cast that
      ' fails, elevage stays Nothing.
      If facture.Tiers.NumeroTiers.TypeTiers = InterServices.Objets.TypeTiersEnum.Cheptel Then elevage = TryCast(facture.Tiers, Cheptel)
      ' Without a herd, the invoice itself supplies the top addressee block; the fields ending in
      ' "Fact" below always take the invoice's own billing address.
      Dim adresse As GallaTor.Objets.Core.IAdresse = If(elevage Is Nothing, CType(facture, GallaTor.Objets.Core.IAdresse), elevage.AdresseCourrier)

      ' Totals are recomputed before any amount is read, so the Net figures and VAT groups written
      ' below match the current articles.
      facture.RecalculTotaux()
      ' A reprint keeps the date the receipt was first printed.
      Dim dateEdition As Date = If(facture.EditionRecu Is Nothing, Date.Now, facture.EditionRecu.SuiviInitial.DateHeureEdition)

      With e.Document
        .FormFieldSetValue("NumFact", facture.LibelleNumeroOrdreComplet)
        ' A missing order or billing request prints placeholder text instead of dereferencing
        ' Nothing.
        If facture.Commande Is Nothing Then .FormFieldSetValue("NumCommande", " - ") Else .FormFieldSetValue("NumCommande", facture.Commande.LibelleNumeroCommandeComplet)
        .FormFieldSetValue("DtSaisie", facture.DateCreation.ToShortDateString)
        If facture.DemandeFacturation Is Nothing Then
          .FormFieldSetValue("NumDemFact", " - ")
          .FormFieldSetValue("DtDemFact", "--/--/----")
        Else
          .FormFieldSetValue("NumDemFact", facture.DemandeFacturation.LibelleNumeroDemandeComplet)
          .FormFieldSetValue("DtDemFact", facture.DemandeFacturation.DateValidation.ToShortDateString)
        End If

        .FormFieldSetValue("NomEleveur", adresse.Destinataire1)
        .FormFieldSetValue("Adresse", adresse.AdresseSeuleFormatted.ToPrintString)
        .FormFieldSetValue("CPVille", adresse.CodePostalCommune)
        .FormFieldSetValue("DtEdition", dateEdition.ToShortDateString)
        .FormFieldSetValue("NumTitreComplet", facture.LibelleNumeroTitreComplet)
        .FormFieldSetValue("NumTiers", facture.Tiers.FormattedNumeroTiers)
        ' The accounting code is shown in parentheses only when set, e.g. "ABC" prints "(ABC)";
        ' otherwise the field is emptied.
        .FormFieldSetValue("NumCompta", If(String.IsNullOrEmpty(facture.Tiers.CodeBellemex), "", "(" & facture.Tiers.CodeBellemex & ")"))
        .FormFieldSetValue("NomEleveurFact", facture.Destinataire1)
        .FormFieldSetValue("AdresseFact", facture.AdresseSeuleFormatted.ToPrintString)
        .FormFieldSetValue("CPVilleFact", facture.CodePostalCommune)
        Dim libelle As String = facture.Prestation.LibellePrestationForPrint
        ' The period label is appended after " - " only when it is non-empty; otherwise the
        ' service label stands alone.
        .FormFieldSetValue("TypeFact", If(String.IsNullOrEmpty(facture.LibelleAnneeMoisCL), libelle, libelle & " - " & facture.LibelleAnneeMoisCL))

        ' Tables are first cut back to header plus one data row, so the rows added next are
        ' counted from that single-row layout even if the document was written before.
        ViderTableaux(e.Document)
        ' Row 2 is the one data row, so n articles need n - 1 extra rows below it: 3 articles add
        ' 2 rows and fill rows 2 to 4; with 0 or 1 article nothing is added.
        If facture.Articles.Count > 1 Then .TableauAjouterLignesDessous("Tableau_Articles", 2, facture.Articles.Count - 1)
        If facture.GroupesTva.Count > 1 Then .TableauAjouterLignesDessous("Tableau_TVA", 2, facture.GroupesTva.Count - 1)

        Dim ligne As Integer = 2
        ' If any article count has decimals, every count uses two decimals, otherwise none; e.g.
        ' counts 2.5 and 1 print "2.50" and "1.00".
        Dim formatNombre As String = If(facture.Articles.NombreElementsContainsDecimales, "N2", "N0")
        For Each article As Article In facture.Articles
          .TableauSetValeurCellule("Tableau_Articles", ligne, 1, article.NombreElement.ToCustomString(formatNombre))
          ' Observations go on a second line in parentheses, except when empty or for the CLAIT
          ' category, where only the tariff label is printed.
          .TableauSetValeurCellule("Tableau_Articles", ligne, 2, If(String.IsNullOrEmpty(article.Observations) Or facture.CodeCategoriePrestation = "CLAIT",
                                                                   article.TarifArticleLibelle,
                                                                   ("{0}" & Environment.NewLine & "({1})").ToFormatInvariant(article.TarifArticleLibelle, article.Observations)))
          .TableauSetValeurCellule("Tableau_Articles", ligne, 3, article.TarifArticleMontantUnitHT.ToCurrencyString(2))
          .TableauSetValeurCellule("Tableau_Articles", ligne, 4, article.Net.HT.ToCurrencyString(2))
          .TableauSetValeurCellule("Tableau_Articles", ligne, 5, article.TarifArticleCodeTva)
          ligne += 1
        Next

        ligne = 2
        ' Groups are ordered by GroupeTva's own default comparison, so the VAT rows come out in
        ' that order rather than in dictionary order.
        For Each tva As GroupeTva In facture.GroupesTva.Values.OrderBy(Function(g) g)
          .TableauSetValeurCellule("Tableau_TVA", ligne, 1, tva.CodeTva)
          .TableauSetValeurCellule("Tableau_TVA", ligne, 2, tva.TotalHT.ToCurrencyString(2))
          .TableauSetValeurCellule("Tableau_TVA", ligne, 3, tva.TauxTva.ToPourcentString(2))
          .TableauSetValeurCellule("Tableau_TVA", ligne, 4, tva.TotalTva.ToCurrencyString(2))
          ligne += 1
        Next

        ' The totals table holds HT, VAT and TTC in rows 1 to 3 of column 2.
        .TableauSetValeurCellule("Tableau_Total", 1, 2, facture.Net.HT.ToCurrencyString(2))
        .TableauSetValeurCellule("Tableau_Total", 2, 2, facture.Net.TVA.ToCurrencyString(2))
        .TableauSetValeurCellule("Tableau_Total", 3, 2, facture.Net.TTC.ToCurrencyString(2))
      End With

      e.Handled = True
    End Sub

    Protected Overrides Sub OnDocumentResetWrittenData(ByVal e As DocumentWriteDataEventArgs(Of Facture, WordDocument))
      If e Is Nothing Then Throw New ArgumentNullException("e")
      MyBase.OnDocumentResetWrittenData(e)
      ' Clearing the tables here leaves the template in the single-row layout that the next write
      ' expects.
      ViderTableaux(e.Document)
      e.Handled = True
    End Sub

    ''' <summary>Brings each table back to its header row and one blank data row.</summary>
    Private Shared Sub ViderTableaux(ByVal doc As WordDocument)
      ' Rows are deleted from the last down to row 3, so each deletion leaves the indices still to
      ' visit unchanged; a table of only 2 rows skips the loop.
      For Each tableau As String In {"Tableau_Articles", "Tableau_TVA"}
        For i As Integer = doc.TableauNombreLignes(tableau) To 3 Step -1
          doc.TableauSupprimeLigne(tableau, i)
        Next
        ' Row 1 is the header and is kept; row 2 is kept but emptied, giving the one data row that
        ' OnDocumentBeginWriteData grows from.
        doc.TableauEffaceContenuLigne(tableau, 2)
      Next
      ' Only column 2 of the totals is emptied, so the labels in column 1 stay.
      doc.TableauEffaceContenuColonne("Tableau_Total", 2)
    End Sub

  End Class

End Namespace
