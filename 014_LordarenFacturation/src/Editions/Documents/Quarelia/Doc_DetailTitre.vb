' Fills a service copy of an invoice title from a Facture. It writes the header numbers and dates,
' the mailing and billing addresses, then three tables: articles, VAT breakdown and totals.
' OnDocumentBeginWriteData recalculates the totals first, then resets the tables with
' NettoyageTableaux. It grows each table to one row per article or VAT group and writes the cells
' from row 2 on. OnDocumentResetWrittenData calls the same NettoyageTableaux, so between editions
' each table goes back to its header plus one empty data row, which the row-adding code relies on.
Option Strict On
Option Explicit On 

Imports GallaTor.Office.Interop
Imports GallaTor.Objets.Editions
Imports GallaTor.Extensions

Imports Lordaren.Facturation.Objets
Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.Core.Editions

Namespace Editions.Documents.Quarelia
    Friend NotInheritable Class Doc_DetailTitre
        Inherits LordarenWordDocument(Of Facture)

#Region " Constructeurs "
        Public Sub New(nombreExemplaires As Integer)
            MyBase.New(nombreExemplaires)
        End Sub
#End Region

#Region " OnLoadingDocuments "
        Public Overrides ReadOnly Property Description As String
            Get
                Return "Copie service d'un titre Chambre Régionale"
            End Get
        End Property

        Protected Overrides Sub OnLoadingDocuments(ByVal e As LoadingDocumentsInteropEventArgs)
            MyBase.OnLoadingDocuments(e)
            If e Is Nothing Then Throw New ArgumentNullException("e")

            e.ModeleFileName = String.Concat(ModeleDirectory, "\Facturation\DALROLOR_DetailTitre.doc")
        End Sub
#End Region

#Region " OnDocumentBeginWriteData "
        Protected Overrides Sub OnDocumentBeginWriteData(ByVal e As DocumentWriteDataEventArgs(Of Facture, WordDocument))
            MyBase.OnDocumentBeginWriteData(e)
            If e Is Nothing Then Throw New ArgumentNullException("e")

            ' This stays Nothing unless the invoice's tiers is of type Cheptel and really is a
            ' Cheptel instance.
            Dim cheptel As Cheptel = Nothing
            Dim adresseCourrier As GallaTor.Objets.Core.IAdresse

            Dim fact = e.DataEntity
            Dim presta As Prestation = fact.Prestation
            Dim numTiers As String = fact.Tiers.FormattedNumeroTiers
            If fact.Tiers.NumeroTiers.TypeTiers = InterServices.Objets.TypeTiersEnum.Cheptel Then cheptel = TryCast(fact.Tiers, Cheptel)

            ' The mailing address comes from the cheptel when there is one, otherwise from the
            ' invoice itself through its IAdresse implementation.
            adresseCourrier = If(cheptel Is Nothing, CType(fact, GallaTor.Objets.Core.IAdresse), cheptel.AdresseCourrier)
            ' Totals are recalculated before any amount is read, so Net and GroupesTva match the
            ' current articles.
            fact.RecalculTotaux()
            ' -----------------------------------------------------
            Dim dateEdition = If(fact.EditionRecu Is Nothing, DateTime.Now, fact.EditionRecu.SuiviInitial.DateHeureEdition)

            With e.Document
                ' Traitement des informations "FACTURE"
                .FormFieldSetValue("NumFact", fact.LibelleNumeroOrdreComplet)
                Dim cmde = fact.Commande
                If cmde Is Nothing Then .FormFieldSetValue("NumCommande", " - ") Else .FormFieldSetValue("NumCommande", cmde.LibelleNumeroCommandeComplet)
                .FormFieldSetValue("DtSaisie", fact.DateCreation.ToShortDateString)
                Dim demfact = fact.DemandeFacturation
                ' With no billing request, both of its fields get placeholders instead of staying
                ' blank.
                If demfact Is Nothing Then
                    .FormFieldSetValue("NumDemFact", " - ")
                    .FormFieldSetValue("DtDemFact", "--/--/----")
                Else
                    .FormFieldSetValue("NumDemFact", demfact.LibelleNumeroDemandeComplet)
                    .FormFieldSetValue("DtDemFact", demfact.DateValidation.ToShortDateString)
                End If

                ' Traitement des informations "TIERS"
                .FormFieldSetValue("NomEleveur", adresseCourrier.Destinataire1)
                .FormFieldSetValue("Adresse", adresseCourrier.AdresseSeuleFormatted.ToPrintString)
                .FormFieldSetValue("CPVille", adresseCourrier.CodePostalCommune)
                .FormFieldSetValue("DtEdition", dateEdition.ToShortDateString)
                .FormFieldSetValue("NumTitreComplet", fact.LibelleNumeroTitreComplet)

                .FormFieldSetValue("NumTiers", numTiers)
                ' The accounting code is shown in parentheses only when present. An empty or
                ' Nothing code writes an empty field.
                If String.IsNullOrEmpty(fact.Tiers.CodeBellemex) Then
                    .FormFieldSetValue("NumCompta", "")
                Else
                    .FormFieldSetValue("NumCompta", String.Concat("(", fact.Tiers.CodeBellemex, ")"))
                End If

                ' Traitement des informations "FACTURE"
                .FormFieldSetValue("NomEleveurFact", fact.Destinataire1)
                .FormFieldSetValue("AdresseFact", fact.AdresseSeuleFormatted.ToPrintString)
                .FormFieldSetValue("CPVilleFact", fact.CodePostalCommune)
                ' Example: a print label "X" with LibelleAnneeMoisCL "Y" gives "X - Y". An empty
                ' LibelleAnneeMoisCL gives just "X".
                Dim typefact As String = If(String.IsNullOrEmpty(fact.LibelleAnneeMoisCL), presta.LibellePrestationForPrint, String.Concat(presta.LibellePrestationForPrint, " - ", fact.LibelleAnneeMoisCL))
                .FormFieldSetValue("TypeFact", typefact)

                ' Articles
                NettoyageTableaux(e.Document)
                ' Row 1 is the header and row 2 is the first data row. With 4 articles, 3 rows are
                ' added below row 2, so rows 2 to 5 hold them. With 0 or 1 article nothing is
                ' added.
                If fact.Articles.Count > 1 Then .TableauAjouterLignesDessous("Tableau_Articles", 2, fact.Articles.Count - 1)
                If fact.GroupesTva.Count > 1 Then .TableauAjouterLignesDessous("Tableau_TVA", 2, fact.GroupesTva.Count - 1)

                Dim ligneCount As Integer = 0
                ' One format covers the whole quantity column: N2 for every quantity when
                ' NombreElementsContainsDecimales is True, otherwise N0.
                Dim format = If(fact.Articles.NombreElementsContainsDecimales, "N2", "N0")
                For Each art In fact.Articles
                    .TableauSetValeurCellule("Tableau_Articles", 2 + ligneCount, 1, art.NombreElement.ToCustomString(format))
                    ' Observations are shown only when they are present and the category is not
                    ' "CLAIT". In that case the label and observations go on two lines, with the
                    ' observations in parentheses.
                    If String.IsNullOrEmpty(art.Observations) Or fact.CodeCategoriePrestation = "CLAIT" Then
                        .TableauSetValeurCellule("Tableau_Articles", 2 + ligneCount, 2, art.TarifArticleLibelle)
                    Else
                        .TableauSetValeurCellule("Tableau_Articles", 2 + ligneCount, 2, ("{0}" & Environment.NewLine & "({1})").ToFormatInvariant(art.TarifArticleLibelle, art.Observations))
                    End If
                    .TableauSetValeurCellule("Tableau_Articles", 2 + ligneCount, 3, art.TarifArticleMontantUnitHT.ToCurrencyString(2))
                    .TableauSetValeurCellule("Tableau_Articles", 2 + ligneCount, 4, art.Net.HT.ToCurrencyString(2))
                    .TableauSetValeurCellule("Tableau_Articles", 2 + ligneCount, 5, art.TarifArticleCodeTva)
                    ligneCount += 1
                Next art

                ' Détail TVA
                Dim listeTVA As New List(Of GroupeTva)
                ' Only the values of the GroupesTva entries are kept and sorted, so the row order
                ' follows GroupeTva's own comparison rather than the collection's order.
                For Each entry In fact.GroupesTva
                    listeTVA.Add(entry.Value)
                Next entry
                listeTVA.Sort()
                ligneCount = 0
                For Each tva In listeTVA
                    .TableauSetValeurCellule("Tableau_TVA", 2 + ligneCount, 1, tva.CodeTva)
                    .TableauSetValeurCellule("Tableau_TVA", 2 + ligneCount, 2, tva.TotalHT.ToCurrencyString(2))
                    .TableauSetValeurCellule("Tableau_TVA", 2 + ligneCount, 3, tva.TauxTva.ToPourcentString(2))
                    .TableauSetValeurCellule("Tableau_TVA", 2 + ligneCount, 4, tva.TotalTva.ToCurrencyString(2))
                    ligneCount += 1
                Next tva

                ' Tableau_Total has fixed rows in column 2: row 1 is HT, row 2 is VAT and row 3 is
                ' TTC.
                .TableauSetValeurCellule("Tableau_Total", 1, 2, fact.Net.HT.ToCurrencyString(2))
                .TableauSetValeurCellule("Tableau_Total", 2, 2, fact.Net.Tva.ToCurrencyString(2))
                .TableauSetValeurCellule("Tableau_Total", 3, 2, fact.Net.Ttc.ToCurrencyString(2))
            End With

            e.Handled = True
        End Sub
        Protected Overrides Sub OnDocumentResetWrittenData(ByVal e As DocumentWriteDataEventArgs(Of Facture, WordDocument))
            MyBase.OnDocumentResetWrittenData(e)
            If e Is Nothing Then Throw New ArgumentNullException("e")

            ' Clearing the tables returns the template to the state the next
            ' OnDocumentBeginWriteData expects.
            NettoyageTableaux(e.Document)

            e.Handled = True
        End Sub
        ''' <summary>
        ''' Rows are deleted from the last one down to row 3, so each deletion leaves the indexes
        ''' still to visit unchanged. Row 2 is kept but emptied, and the totals column is cleared. A
        ''' table with 2 rows or fewer skips its loop because the start is already below 3.
        ''' </summary>
        Private Shared Sub NettoyageTableaux(doc As WordDocument)
            With doc
                For rowIndex = .TableauNombreLignes("Tableau_Articles") To 3 Step -1
                    .TableauSupprimeLigne("Tableau_Articles", rowIndex)
                Next rowIndex
                .TableauEffaceContenuLigne("Tableau_Articles", 2)
                For noGrille = .TableauNombreLignes("Tableau_TVA") To 3 Step -1
                    .TableauSupprimeLigne("Tableau_TVA", noGrille)
                Next noGrille
                .TableauEffaceContenuLigne("Tableau_TVA", 2)
                .TableauEffaceContenuColonne("Tableau_Total", 2)
            End With
        End Sub
#End Region

    End Class
End Namespace
