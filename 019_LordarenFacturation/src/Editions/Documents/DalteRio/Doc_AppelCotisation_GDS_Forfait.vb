' Fills a Word template for a flat-rate contribution call, or one of its numbered reminders, from
' a Cotisation and the Facture it carries. OnLoadingDocuments picks the template file.
' OnDocumentBeginWriteData then checks the barcode font, works out the edition date and reminder
' rank, writes the form fields, and fills the article, VAT and total tables. Both the write
' handler and the reset handler call NettoyageTableaux, so each table goes back to a single empty
' data row before rows are added or the document is reused. A missing font cancels the edition
' instead of reaching Handled.
Imports GallaTor.Common.DateTimeConstantes
Imports GallaTor.Common.WindowsFont
Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Editions
Imports GallaTor.Office.Interop
Imports GallaTor.UI.Core
Imports Lordaren.Core.Editions
Imports Lordaren.Facturation.Objets
Namespace Editions.Documents.DalteRio

    ''' <summary>
    ''' Appel de cotisation forfaitisé<para />
    ''' GDS 67
    ''' </summary>
    ''' <remarks></remarks>
    Friend NotInheritable Class Doc_AppelCotisation_GDS_Forfait
        'hérite -->
        Inherits LordarenWordDocument(Of Cotisation)
        'vars -->
        'constructeurs et D. I. -->
        Public Sub New(nombreExemplaires As Integer)
            MyBase.New(nombreExemplaires)
        End Sub
        'properties - méthodes -->
        'properties -->
        Public Overrides ReadOnly Property Description As String
            Get
                Return "Appel de cotisation forfaitisé - GDS 67"
            End Get
        End Property
        'méthodes générales -->
        ''' <summary>
        ''' Evènement sur chargement du document
        ''' </summary>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Protected Overrides Sub OnLoadingDocuments(e As LoadingDocumentsInteropEventArgs)
            If e Is Nothing Then Throw New ArgumentNullException("e")
            MyBase.OnLoadingDocuments(e)
            ' Set after the base call so this path replaces whatever the base handler put in
            ' ModeleFileName; the file is taken from the Cotisation subfolder of ModeleDirectory.
            e.ModeleFileName = ModeleDirectory & "\Cotisation\COTIS_GDS_FORFAIT_Facture.doc"
        End Sub
        ''' <summary>
        ''' Evènement avant l'édition du doc<para />
        ''' </summary>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Protected Overrides Sub OnDocumentBeginWriteData(e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            If e Is Nothing Then Throw New ArgumentNullException("e")
            MyBase.OnDocumentBeginWriteData(e)
            'Vars
            Dim dt_Edition As DateTime
            Dim int_rappel As Byte  '0:Appel de cotisation - 1+:rappel
            Dim str_rappel As String
            Dim str_expedition As String
            Dim str_rap As String
            Dim str_cheptel_reference As String
            'Code -->
            Dim cotisation As Cotisation = e.DataEntity
            ' Totals are recomputed just below, before any amount, VAT group or net value is read
            ' for the fields and tables.
            Dim facture As Facture = cotisation.Facture
            'Init des vars
            str_cheptel_reference = facture.Tiers.FormattedNumeroTiers
            'Calcul des totaux
            facture.RecalculTotaux()
            'Vérif existence de la police
            If Not CheckFont("Code 128") Then
                ' The font is checked before any field is written, so a missing font leaves the
                ' template untouched and Cancel stops the edition.
                UserMessage.MessageCritical("Edition impossible", "L'édition de cet appel de cotisation n'est pas possible car la police 'Code 128' n'est pas installée correctement sur votre poste.")
                e.Cancel = True
                Return
            End If
            'Tip/Détermination du rang de l'edition --->
            If facture.EditionAppelCotisation Is Nothing Then
                ' No contribution-call edition is recorded yet, so this is the first call: it is
                ' dated now with rank 0.
                dt_Edition = Date.Now
                int_rappel = 0
            Else
                ' Every later edition keeps the date of the initial edition, not today's date.
                dt_Edition = facture.EditionAppelCotisation.SuiviInitial.DateHeureEdition
                'Si imprimé montage
                If e.ModeEdition = ModeEditionDocument.ImprimeLot Or _
                    e.ModeEdition = ModeEditionDocument.Reimprimee Then
                    ' In batch or reprint mode the rank comes from the history entry being
                    ' printed, so a reprint shows the rank it had before.
                    int_rappel = e.EditHistoView.Rang
                Else
                    ' Otherwise this is a new reminder one step past the last recorded one. For
                    ' example, last rank 1 gives 2, printed as '2', 'ème', 'RAPPEL'. CByte throws
                    ' an OverflowException if the sum exceeds 255.
                    int_rappel = CByte(facture.EditionAppelCotisation.DernierSuivi.Rang + 1)
                End If
            End If
            'Infos litterales en fonction du rang
            If int_rappel = 0 Then
                ' Rank 0 leaves the three reminder fields blank, so the template reads as a plain
                ' call.
                str_rappel = String.Empty
                str_expedition = String.Empty
                str_rap = String.Empty
            ElseIf int_rappel = 1 Then
                str_rappel = int_rappel.ToNumberString()
                ' Only rank 1 gets the 'er' suffix; every higher rank takes 'ème' in the branch
                ' below.
                str_expedition = "er"
                str_rap = "RAPPEL"
            Else
                str_rappel = int_rappel.ToNumberString()
                str_expedition = "ème"
                str_rap = "RAPPEL"
            End If
            'Infos document -->
            With e.Document
                ' The reference, invoice number, year and reminder text appear several times in
                ' the template, so each copy has its own numbered field (Cheptel1 to 3, Rg1 and 2,
                ' and so on) holding the same value.
                .FormFieldSetValue("Cheptel1", str_cheptel_reference)
                .FormFieldSetValue("NumFact1", facture.LibelleNumeroOrdreComplet)
                .FormFieldSetValue("Rg1", str_rappel)
                .FormFieldSetValue("Exp1", str_expedition)
                .FormFieldSetValue("Rap1", str_rap)
                .FormFieldSetValue("NomEleveur", facture.Destinataire1)
                .FormFieldSetValue("Adresse", facture.AdresseSeuleFormatted.ToPrintString)
                .FormFieldSetValue("CPVille", facture.CodePostalCommune)
                .FormFieldSetValue("DtEdition", dt_Edition.ToShortDateString)
                .FormFieldSetValue("NomEleveur", facture.Destinataire1)
                .FormFieldSetValue("Adresse", facture.AdresseSeuleFormatted.ToPrintString)
                .FormFieldSetValue("CPVille", facture.CodePostalCommune)
                .FormFieldSetValue("Annee1", facture.Annee.Notation4Chiffres)
                If int_rappel = 0 Then
                    ' A first call uses the invoice's own payment deadline. A reminder uses the
                    ' edition date plus 21 days, and that date is the initial edition's, so a
                    ' reminder printed later still gets D + 21, where D is the first edition day.
                    .FormFieldSetValue("DtLimite", facture.DateLimitePaiement.ToShortDateString)
                Else
                    .FormFieldSetValue("DtLimite", dt_Edition.AddDays(21).ToShortDateString)
                End If
                .FormFieldSetValue("Cheptel2", str_cheptel_reference)
                .FormFieldSetValue("Annee2", facture.Annee.Notation4Chiffres)
                .FormFieldSetValue("Rg2", str_rappel)
                .FormFieldSetValue("Exp2", str_expedition)
                .FormFieldSetValue("Rap2", str_rap)
                .FormFieldSetValue("Cheptel3", str_cheptel_reference)
                .FormFieldSetValue("NomEleveur1", facture.Destinataire1)
                .FormFieldSetValue("NumFact2", facture.LibelleNumeroOrdreComplet)
                .FormFieldSetValue("Annee3", facture.Annee.Notation4Chiffres)
                .FormFieldSetValue("MontantTalon", facture.Net.Ttc.ToCurrencyString(2))
                .FormFieldSetValue("CodeBarre", cotisation.SequenceCodeBarrePourImpression)
                'Articles
                NettoyageTableaux(e.Document)
                'Lignes de la table articles facturés
                If facture.Articles.Count > 1 Then
                    ' NettoyageTableaux has left one data row at index 2, so adding Count - 1 rows
                    ' below it gives rows 2 to Count + 1. For example, 3 articles add 2 rows,
                    ' filled as rows 2, 3 and 4; zero or one article adds nothing.
                    .TableauAjouterLignesDessous("Tableau_Articles", 2, facture.Articles.Count - 1)
                End If
                'Lignes de la table TVA
                If facture.GroupesTva.Count > 1 Then
                    .TableauAjouterLignesDessous("Tableau_TVA", 2, facture.GroupesTva.Count - 1)
                End If
                'MAJ de la table articles facturés
                Dim int_i As Integer = 0
                ' A single article with a decimal quantity switches the whole quantity column to
                ' two decimals, so every row is formatted the same way.
                Dim format As String = If(facture.Articles.NombreElementsContainsDecimales, "N2", "N0")
                For Each article As Article In facture.Articles
                    .TableauSetValeurCellule("Tableau_Articles", 2 + int_i, 1, article.NombreElement.ToCustomString(format))
                    'Prise en compte des observations du Tarif si existe <- REQ 2024 Forfaitisation de la cotisation GDS 67
                    If String.IsNullOrEmpty(article.Observations) Then
                        .TableauSetValeurCellule("Tableau_Articles", 2 + int_i, 2, article.TarifArticleLibelle)
                    Else
                        ' Observations go on a second line, in parentheses, under the tariff
                        ' label.
                        .TableauSetValeurCellule("Tableau_Articles", 2 + int_i, 2, ("{0}" & vbCrLf & "({1})").ToFormatInvariant(article.TarifArticleLibelle, article.Observations))
                    End If
                    'FIN Prise en compte des observations du Tarif si existe <- REQ 2024 Forfaitisation de la cotisation GDS 67
                    .TableauSetValeurCellule("Tableau_Articles", 2 + int_i, 3, article.TarifArticleMontantUnitHT.ToCurrencyString(2))
                    .TableauSetValeurCellule("Tableau_Articles", 2 + int_i, 4, article.Net.HT.ToCurrencyString(2))
                    .TableauSetValeurCellule("Tableau_Articles", 2 + int_i, 5, article.TarifArticleCodeTva)
                    int_i += 1
                Next
                'MAJ de la table tva
                Dim list_gt As New List(Of GroupeTva)
                ' GroupesTva is keyed by integer. Its values are copied into a list so they can be
                ' sorted by GroupeTva's own ordering before being written from row 2 down.
                For Each gt As KeyValuePair(Of Integer, GroupeTva) In facture.GroupesTva
                    list_gt.Add(gt.Value)
                Next
                list_gt.Sort()
                int_i = 0
                For Each gt As GroupeTva In list_gt
                    .TableauSetValeurCellule("Tableau_TVA", 2 + int_i, 1, gt.CodeTva)
                    .TableauSetValeurCellule("Tableau_TVA", 2 + int_i, 2, gt.TotalHT.ToCurrencyString(2))
                    .TableauSetValeurCellule("Tableau_TVA", 2 + int_i, 3, gt.TauxTva.ToPourcentString(2))
                    .TableauSetValeurCellule("Tableau_TVA", 2 + int_i, 4, gt.TotalTva.ToCurrencyString(2))
                    int_i += 1
                Next
                'Total
                .TableauSetValeurCellule("Tableau_Total", 1, 2, facture.Net.HT.ToCurrencyString(2))
                .TableauSetValeurCellule("Tableau_Total", 2, 2, facture.Net.Tva.ToCurrencyString(2))
                .TableauSetValeurCellule("Tableau_Total", 3, 2, facture.Net.Ttc.ToCurrencyString(2))
            End With
            ' Reached only on the full write path; the early font-check return relies on Cancel
            ' and leaves Handled unset.
            e.Handled = True
        End Sub
        ''' <summary>
        ''' Rappel de stockage des données de l'objet dans le document
        ''' </summary>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Protected Overrides Sub OnDocumentResetWrittenData(e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            If e Is Nothing Then Throw New ArgumentNullException("e")
            MyBase.OnDocumentResetWrittenData(e)
            ' Returns the tables to one empty data row each, the starting layout
            ' OnDocumentBeginWriteData expects before it inserts rows.
            NettoyageTableaux(e.Document)
            e.Handled = True
        End Sub
        ''' <summary>
        ''' Nettoyage des tableaux
        ''' </summary>
        ''' <remarks></remarks>
        Private Shared Sub NettoyageTableaux(doc As WordDocument)
            With doc
                'clear article facturé
                For int_i As Integer = .TableauNombreLignes("Tableau_Articles") To 3 Step -1
                    ' Rows are deleted from the last one down to row 3, so each deletion leaves
                    ' the indexes still to be deleted unchanged. Row 2 is kept as the data row and
                    ' only emptied afterwards.
                    .TableauSupprimeLigne("Tableau_Articles", int_i)
                Next
                .TableauEffaceContenuLigne("Tableau_Articles", 2)
                'clear tva
                For int_i As Integer = .TableauNombreLignes("Tableau_TVA") To 3 Step -1
                    .TableauSupprimeLigne("Tableau_TVA", int_i)
                Next
                .TableauEffaceContenuLigne("Tableau_TVA", 2)
                ' Only column 2 of the totals table receives values, so only that column is
                ' cleared and the other columns are left as they are.
                .TableauEffaceContenuColonne("Tableau_Total", 2)
            End With
        End Sub
    End Class

End Namespace
