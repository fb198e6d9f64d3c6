' Turns one invoice into a printed receipt by filling a Word template with the invoice header, two
' address blocks, payment details, a line-item table, a VAT table and a totals block.
' OnLoadingDocuments picks the template file. OnDocumentBeginWriteData then fills it from the
' invoice carried by the event. NettoyageTableaux is shared by the fill step and
' OnDocumentResetWrittenData: it brings each table back to one blank data row, so every fill
' starts from the same layout and a reset leaves no values behind.
#Region "Directives Imports/Option"
Option Strict On
Option Explicit On
Option Infer Off

Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.Facturation.Objets
#End Region

Namespace Editions.Documents.DalteRio

#Region "Classe giud et Codes Objets Métiers"
  ''' <summary>
  ''' Holds no state of its own: every value it writes is read from the event's DataEntity during
  ''' each write, and the copy count is only passed on to the base class.
  ''' </summary>
  Friend NotInheritable Class Doc_Recu
    Inherits Core.Editions.LordarenWordDocument(Of Facture)

#Region "Constantes"
#End Region

#Region "Variables"
#End Region

#Region "Constructeur"

    ''' <summary>
    ''' Constructeur avec le nombre d'exemplaires
    ''' </summary>
    ''' <param name="nombreExemplaires">Le nombre d'exemplaires à éditer</param>
    Public Sub New(ByVal nombreExemplaires As Integer)
      MyBase.New(nombreExemplaires)
    End Sub

#End Region

#Region "Propriétés"

    ''' <summary>
    ''' Retourne la description du document
    ''' </summary>
    Public Overrides ReadOnly Property Description() As String
      Get
        Return "Reçu Organisme Exemple - Service Elevage"
      End Get
    End Property

#End Region

#Region "Events Overrides"

    ''' <summary>
    ''' Chargement des documents 
    ''' </summary>
    ''' <param name="e">LoadingDocumentsInteropEventArgs</param>
    <System.Diagnostics.DebuggerStepThrough()>
    Protected Overrides Sub OnLoadingDocuments(e As GallaTor.Objets.Editions.LoadingDocumentsInteropEventArgs)
      If e Is Nothing Then Throw New ArgumentNullException("e")
      MyBase.OnLoadingDocuments(e)
      ' Runs after the base handler, so this template path replaces any file name the base may
      ' already have set on the event arguments.
      e.ModeleFileName = ModeleDirectory & "\Facturation\EDE_Recu.doc"
    End Sub

    ''' <summary>
    ''' Evènement déclenché avant le remplissage des données
    ''' </summary>
    ''' <param name="e">Les informations complémentaires</param>
    <System.Diagnostics.DebuggerStepThrough()>
    Protected Overrides Sub OnDocumentBeginWriteData(e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of Facture, GallaTor.Office.Interop.WordDocument))

      If e Is Nothing Then Throw New ArgumentNullException("e")
      MyBase.OnDocumentBeginWriteData(e)

      'Récupération des infos d'entrée
      Dim facture As Facture = e.DataEntity
      Dim prestation As Prestation = facture.Prestation
      Dim cpc As String = facture.Tiers.FormattedNumeroTiers
      Dim elevage As Cheptel = Nothing
      ' The herd is only looked up when the third party's type is Cheptel; if the cast still
      ' yields Nothing, the address falls back to the invoice itself, which is used through its
      ' IAdresse interface.
      If facture.Tiers.NumeroTiers.TypeTiers = InterServices.Objets.TypeTiersEnum.Cheptel Then elevage = TryCast(facture.Tiers, Cheptel)
      Dim adresse As GallaTor.Objets.Core.IAdresse = If(elevage Is Nothing, CType(facture, GallaTor.Objets.Core.IAdresse), elevage.AdresseCourrier)

      'Tétation et récupération de la date d'impression
      facture.RecalculTotaux()
      ' A receipt that was already printed keeps the date of its first edition, so a reprint shows
      ' the original date; only a first print uses the current time.
      Dim datePrint As Date = If(facture.EditionRecu Is Nothing, Date.Now, facture.EditionRecu.SuiviInitial.DateHeureEdition)

      With e.Document

        ' Information sur La Facture.
        .FormFieldSetValue("NumRecu", facture.LibelleNumeroOrdreComplet)
        ' Invoices without an order get " - " instead of an empty field, so the template never
        ' shows a blank order number.
        If facture.Commande Is Nothing Then .FormFieldSetValue("NumCommande", " - ") Else .FormFieldSetValue("NumCommande", facture.Commande.LibelleNumeroCommandeComplet)
        .FormFieldSetValue("DtSaisie", facture.DateCreation.ToShortDateString)

        ' Destinataire de la facture.
        .FormFieldSetValue("NomEleveur", adresse.Destinataire1)
        .FormFieldSetValue("Adresse", adresse.AdresseSeuleFormatted.ToPrintString)
        .FormFieldSetValue("CPVille", adresse.CodePostalCommune)
        .FormFieldSetValue("DtEdition", datePrint.ToShortDateString)
        .FormFieldSetValue("NumTiers", cpc)
        ' An empty code clears the field rather than leaving the template text; otherwise the code
        ' is shown in parentheses, for example "(ABC)".
        If String.IsNullOrEmpty(facture.Tiers.CodeBellemex) Then .FormFieldSetValue("NumCompta", "") Else .FormFieldSetValue("NumCompta", "(" & facture.Tiers.CodeBellemex & ")")

        ' This second block always uses the invoice's own billing address, while the block above
        ' may use the herd's mailing address.
        .FormFieldSetValue("NomEleveurFact", facture.Destinataire1)
        .FormFieldSetValue("AdresseFact", facture.AdresseSeuleFormatted.ToPrintString)
        .FormFieldSetValue("CPVilleFact", facture.CodePostalCommune)

        ' The prestation label gets the month label only when one exists, for example "Label -
        ' Month"; otherwise the label is written alone.
        Dim L As String = If(String.IsNullOrEmpty(facture.LibelleAnneeMoisCL), prestation.LibellePrestationForPrint, prestation.LibellePrestationForPrint & " - " & facture.LibelleAnneeMoisCL)
        .FormFieldSetValue("TypeRecu", L)

        'Information sur le paiement
        Dim mPaiement As Paiement = facture.Paiements(0)
        ' Only the first payment is printed; when it is Nothing, the payment date and mode fields
        ' keep whatever the template holds.
        If mPaiement IsNot Nothing Then
          .FormFieldSetValue("DtPaiement", mPaiement.DatePaiement.ToShortDateString)
          .FormFieldSetValue("ModePaiement", mPaiement.LibelleTypePaiement)
        End If

        ' Informations sur les facturettes
        NettoyageTableaux(e.Document)

        'Ajout des lignes nécessaires dans les tableaux
        'Articles
        If facture.Articles.Count > 1 Then .TableauAjouterLignesDessous("Tableau_Articles", 2, facture.Articles.Count - 1)
        'Taux de TVA
        If facture.GroupesTva.Count > 1 Then .TableauAjouterLignesDessous("Tableau_TVA", 2, facture.GroupesTva.Count - 1)

        '1°) Les articles 
        Dim ligneCourante As Integer = 0

        ' Le nombre d'élément
        Dim formatNombreElements As String = If(facture.Articles.NombreElementsContainsDecimales, "N2", "N0")

        ' Tables were first reduced to the single data row 2, then Count - 1 rows were added below
        ' it, so 3 articles fill rows 2, 3 and 4. With no articles, row 2 stays blank. The count
        ' column uses N2 for every row as soon as one count has decimals, and N0 otherwise.
        For Each article As Article In facture.Articles
          'Colonne nombre d'éléments
          .TableauSetValeurCellule("Tableau_Articles", 2 + ligneCourante, 1, article.NombreElement.ToCustomString(formatNombreElements))
          'Colonne libellé
          If String.IsNullOrEmpty(article.Observations) Or facture.CodeCategoriePrestation = "CLAIT" Then
            ' Observations are never printed when the category code is "CLAIT", even when they are
            ' present; the label alone is written.
            .TableauSetValeurCellule("Tableau_Articles", 2 + ligneCourante, 2, article.TarifArticleLibelle)
          Else
            ' The observation goes on a second line of the same cell, in parentheses, after a
            ' carriage return.
            .TableauSetValeurCellule("Tableau_Articles", 2 + ligneCourante, 2, ("{0}" & vbCr & "({1})").ToFormatInvariant(article.TarifArticleLibelle, article.Observations))
          End If
          'Colonne Tarif Unitaire HT
          .TableauSetValeurCellule("Tableau_Articles", 2 + ligneCourante, 3, article.TarifArticleMontantUnitHT.ToCurrencyString(2))
          'Montant HT
          .TableauSetValeurCellule("Tableau_Articles", 2 + ligneCourante, 4, article.Net.HT.ToCurrencyString(2))
          'GroupeTVA
          .TableauSetValeurCellule("Tableau_Articles", 2 + ligneCourante, 5, article.TarifArticleCodeTva)
          'Ligne Suivante
          ligneCourante += 1
        Next

        '2°) Les taux de TVA
        Dim listeTva As New List(Of Facturation.Objets.GroupeTva)
        ' GroupesTva is enumerated as key/value pairs, so the groups are copied into a list and
        ' sorted with GroupeTva's own ordering; the row order then does not depend on the order of
        ' the keys.
        For Each elTva As KeyValuePair(Of Integer, Facturation.Objets.GroupeTva) In facture.GroupesTva
          listeTva.Add(elTva.Value)
        Next
        listeTva.Sort()
        ligneCourante = 0
        For Each elTva As Facturation.Objets.GroupeTva In listeTva
          ' In this template the VAT columns are code, total HT, rate and VAT amount; Doc_Recu_OC
          ' writes rate before HT, so column indexes must follow each template.
          .TableauSetValeurCellule("Tableau_TVA", 2 + ligneCourante, 1, elTva.CodeTva)
          .TableauSetValeurCellule("Tableau_TVA", 2 + ligneCourante, 2, elTva.TotalHT.ToCurrencyString(2))
          .TableauSetValeurCellule("Tableau_TVA", 2 + ligneCourante, 3, elTva.TauxTva.ToPourcentString(2))
          .TableauSetValeurCellule("Tableau_TVA", 2 + ligneCourante, 4, elTva.TotalTva.ToCurrencyString(2))
          ligneCourante += 1
        Next

        '3°) Remplissage du Bloc Total
        .TableauSetValeurCellule("Tableau_Total", 1, 2, facture.Net.HT.ToCurrencyString(2))
        ' Rows 1 to 3 of column 2 take net HT, VAT and TTC, which are read after RecalculTotaux
        ' has run.
        .TableauSetValeurCellule("Tableau_Total", 2, 2, facture.Net.TVA.ToCurrencyString(2))
        .TableauSetValeurCellule("Tableau_Total", 3, 2, facture.Net.TTC.ToCurrencyString(2))

      End With

      ' Handled is set only after every field and table has been written; an exception earlier
      ' leaves it unset.
      e.Handled = True

    End Sub

    ''' <summary>
    ''' Remise à blanc des données du document
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Protected Overrides Sub OnDocumentResetWrittenData(ByVal e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of Facture, GallaTor.Office.Interop.WordDocument))
      If e Is Nothing Then Throw New ArgumentNullException("e")
      MyBase.OnDocumentResetWrittenData(e)
      ' Reset uses the same cleanup as the start of a fill, so after a reset the tables hold one
      ' empty data row and a blank totals column.
      NettoyageTableaux(e.Document)
      e.Handled = True
    End Sub


#End Region

    ''' <summary>
    ''' Shared helper that leaves rows 1 and 2 of the article and VAT tables, clears row 2's cells
    ''' and clears column 2 of the totals table. Tables with two rows or fewer are not shortened.
    ''' </summary>
    Private Shared Sub NettoyageTableaux(ByVal doc As GallaTor.Office.Interop.WordDocument)

      With doc

        ' Les articles.
        For i As Integer = .TableauNombreLignes("Tableau_Articles") To 3 Step -1
          ' Rows are deleted from the last one down to row 3, so each deletion leaves the indexes
          ' of the rows still to be deleted unchanged.
          .TableauSupprimeLigne("Tableau_Articles", i)
        Next
        ' Row 2 is emptied rather than deleted, because the fill step inserts new rows below it
        ' and needs it as the first data row.
        .TableauEffaceContenuLigne("Tableau_Articles", 2)

        ' Les taux de TVA.
        For i As Integer = .TableauNombreLignes("Tableau_TVA") To 3 Step -1
          .TableauSupprimeLigne("Tableau_TVA", i)
        Next
        .TableauEffaceContenuLigne("Tableau_TVA", 2)

        ' Le total.
        .TableauEffaceContenuColonne("Tableau_Total", 2)

      End With

    End Sub

  End Class
#End Region

End Namespace
