' Builds the sheep/goat receipt from one invoice by filling a Word template through bookmarks, not
' form fields. It follows the same sequence as Doc_Recu: pick the template, recompute the totals,
' write the header, reset the tables to one data row, add rows, then fill the articles, the sorted
' VAT groups and the totals. The differences are the receipt title, taken from the prestation
' code, a receipt number built from the order number and the year, the invoice address alone, and
' a different column order in the article and VAT tables.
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
  ''' Keeps no fields; every value it writes comes from the event's DataEntity, and the copy count
  ''' only goes to the base constructor.
  ''' </summary>
  Friend NotInheritable Class Doc_Recu_OC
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
        Return "Reçu E.D.E (Ovins/Caprins)"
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
      ' Set after the base handler, so this template file name takes precedence over any the base
      ' may have set.
      e.ModeleFileName = ModeleDirectory & "\Facturation\EDE_Recu_OC.doc"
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
      ' The accounting code, when present, follows the formatted number in parentheses, as "number
      ' (code)"; otherwise the number is written alone.
      Dim cpc As String = If(String.IsNullOrEmpty(facture.Tiers.CodeBellemex), facture.Tiers.FormattedNumeroTiers, "{0} ({1})".ToFormatInvariant(facture.Tiers.FormattedNumeroTiers, facture.Tiers.CodeBellemex))

      'Tétation et récupération de la date d'impression
      facture.RecalculTotaux()
      ' A receipt that was already printed keeps the date of its first edition; only a first print
      ' is dated with the current time.
      Dim datePrint As Date = If(facture.EditionRecu Is Nothing, Date.Now, facture.EditionRecu.SuiviInitial.DateHeureEdition)

      'Construction du libellé du type de bulletin
      Dim titreRecu As String
      ' Two prestation codes get fixed titles. Any other code uses its category label, or an empty
      ' title when there is no category. No prestation at all also gives an empty title.
      If facture.Prestation IsNot Nothing Then
        Select Case facture.Prestation.CodePrestation
          Case "BCOC" : titreRecu = "Boucles Ovins/Caprins"
          Case "BCNA" : titreRecu = "Boucles Ovins/Caprins (Nains)"
          Case Else
            titreRecu = If(facture.Prestation.Categorie IsNot Nothing, facture.Prestation.Categorie.LibelleCategorie, String.Empty)
        End Select
      Else
        titreRecu = String.Empty
      End If

      ' This template is addressed by bookmarks, whereas Doc_Recu fills form fields; the names
      ' must match bookmarks in the template.
      With e.Document

        ' Date d'edition et destinataire
        .BookmarkSetTexte("DtEdition", datePrint.ToShortDateString)
        .BookmarkSetTexte("Cheptel", cpc)
        .BookmarkSetTexte("NomEleveur", facture.Destinataire1)
        ' Only the invoice's own address is printed here; unlike Doc_Recu, the herd mailing
        ' address is never used.
        .BookmarkSetTexte("Adresse", facture.AdresseSeuleFormatted.ToPrintString)
        .BookmarkSetTexte("CPVille", facture.CodePostalCommune)
        ' The receipt number is the order number formatted with ToNumberFixedString(4), then
        ' "-EDE", then the year's two-digit notation.
        .BookmarkSetTexte("NumFact", "{0}-EDE{1}".ToFormatInvariant(facture.NumeroOrdre.ToNumberFixedString(4), facture.Annee.Notation2Chiffres))

        ' Prestation et commande
        .BookmarkSetTexte("TypeRecu", titreRecu)
        Dim mPaiement As Paiement = facture.Paiements(0)
        ' Only the first payment's mode is written, and no payment date is printed; when that
        ' payment is Nothing, the bookmark keeps its template text.
        If mPaiement IsNot Nothing Then .BookmarkSetTexte("ModePaiement", mPaiement.LibelleTypePaiement)
        Dim commande As Commande = facture.Commande
        ' A missing order prints " - ", so the bookmark is never left with template text.
        If commande Is Nothing Then
          .BookmarkSetTexte("NumCommande", " - ")
        Else
          .BookmarkSetTexte("NumCommande", commande.LibelleNumeroCommandeComplet)
        End If

        ' Nettoyage des tableaux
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

        ' After the cleanup, Count - 1 rows were added below row 2, so N articles fill rows 2 to
        ' N+1. The count format is N2 for all rows when any count has decimals, and N0 otherwise.
        For Each article As Article In facture.Articles
          'Colonne libellé
          If String.IsNullOrEmpty(article.Observations) Then
            ' In this template column 1 is the label and column 2 the count, the reverse of
            ' Doc_Recu.
            .TableauSetValeurCellule("Tableau_Articles", 2 + ligneCourante, 1, article.TarifArticleLibelle)
          Else
            ' Observations go on a second line of the cell in parentheses, joined with
            ' Environment.NewLine; no prestation category suppresses them here.
            .TableauSetValeurCellule("Tableau_Articles", 2 + ligneCourante, 1, ("{0}" & Environment.NewLine & "({1})").ToFormatInvariant(article.TarifArticleLibelle, article.Observations))
          End If
          'Colonne nombre d'heures
          .TableauSetValeurCellule("Tableau_Articles", 2 + ligneCourante, 2, article.NombreElement.ToCustomString(formatNombreElements))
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
        ' The groups are copied out of the key/value collection and sorted with GroupeTva's own
        ' comparison, so the VAT rows have a stable order whatever the order of the keys.
        For Each elTva As KeyValuePair(Of Integer, Facturation.Objets.GroupeTva) In facture.GroupesTva
          listeTva.Add(elTva.Value)
        Next
        listeTva.Sort()
        ligneCourante = 0
        For Each elTva As Facturation.Objets.GroupeTva In listeTva
          .TableauSetValeurCellule("Tableau_TVA", 2 + ligneCourante, 1, elTva.CodeTva)
          ' The columns are code, rate, total HT and VAT amount, with rate second, unlike
          ' Doc_Recu.
          .TableauSetValeurCellule("Tableau_TVA", 2 + ligneCourante, 2, elTva.TauxTva.ToPourcentString(2))
          .TableauSetValeurCellule("Tableau_TVA", 2 + ligneCourante, 3, elTva.TotalHT.ToCurrencyString(2))
          .TableauSetValeurCellule("Tableau_TVA", 2 + ligneCourante, 4, elTva.TotalTva.ToCurrencyString(2))
          ligneCourante += 1
        Next

        '3°) Remplissage du Bloc Total
        .TableauSetValeurCellule("Tableau_Total", 1, 2, facture.Net.HT.ToCurrencyString(2))
        ' Rows 1 to 3 of the totals column take net HT, VAT and TTC, read after RecalculTotaux.
        .TableauSetValeurCellule("Tableau_Total", 2, 2, facture.Net.TVA.ToCurrencyString(2))
        .TableauSetValeurCellule("Tableau_Total", 3, 2, facture.Net.TTC.ToCurrencyString(2))

      End With

      ' Handled is reached only once all bookmarks and tables have been written.
      e.Handled = True

    End Sub

    ''' <summary>
    ''' Remise à blanc des données du document
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Protected Overrides Sub OnDocumentResetWrittenData(ByVal e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of Facture, GallaTor.Office.Interop.WordDocument))
      If e Is Nothing Then Throw New ArgumentNullException("e")
      MyBase.OnDocumentResetWrittenData(e)
      ' Reset runs the same cleanup as the fill step, leaving one blank data row per table and an
      ' empty totals column.
      NettoyageTableaux(e.Document)
      e.Handled = True
    End Sub


#End Region

    ''' <summary>
    ''' Same table reset as in Doc_Recu: rows above 2 are removed, row 2 is emptied and column 2 of
    ''' the totals table is cleared.
    ''' </summary>
    Private Shared Sub NettoyageTableaux(ByVal doc As GallaTor.Office.Interop.WordDocument)

      With doc

        ' Les articles.
        For i As Integer = .TableauNombreLignes("Tableau_Articles") To 3 Step -1
          ' Deleting from the highest index down keeps the remaining indexes valid while the loop
          ' runs.
          .TableauSupprimeLigne("Tableau_Articles", i)
        Next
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
