' Fills a Word template with one contribution-call invoice, taken from the Facture linked to the
' Cotisation being printed. OnLoadingDocuments picks the template file, OnDocumentBeginWriteData
' writes the bookmarks and one table row per article, and OnDocumentResetWrittenData shrinks the
' tables back. Both write and reset go through NettoyageTableaux, so filling always starts from a
' header plus one empty data row.
Imports GallaTor.Office
Imports GallaTor.Office.Interop
Imports GallaTor.Extensions
Imports GallaTor.Objets.Editions

Imports CD = Lordaren.Core
Imports Lordaren.Core.Editions
Imports CF = Lordaren.Facturation
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Editions

Namespace Editions.Documents.DalteRio

#Region "Appel de cotisations"

    ''' <summary>
    ''' Génère un document "Appel de cotisations".
    ''' </summary>
    Friend NotInheritable Class Doc_AppelCotisation
        Inherits CD.Editions.LordarenWordDocument(Of CF.Objets.Cotisation)

        Public Sub New(nombreExemplaires As Integer)
            MyBase.New(nombreExemplaires)
        End Sub

#Region "Propriétés spécifiques"

        Public Overrides ReadOnly Property Description As String
            Get
                Return "Appel Cotisation E.D.E"
            End Get
        End Property

        ''' <summary>
        ''' The base handler runs first and the path is assigned after it, so this template replaces
        ''' any value the base put in ModeleFileName.
        ''' </summary>
        Protected Overrides Sub OnLoadingDocuments(e As LoadingDocumentsInteropEventArgs)
            If (e Is Nothing) Then Throw New ArgumentNullException("e")
            MyBase.OnLoadingDocuments(e)

            e.ModeleFileName = ModeleDirectory & "\Cotisation\COTIS_EDE_Facture.doc"
        End Sub

        Protected Overrides Sub OnDocumentBeginWriteData(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            If (e Is Nothing) Then Throw New ArgumentNullException("e")
            MyBase.OnDocumentBeginWriteData(e)

            Dim strCheptel1 As String
            Dim strNumeroFacture As String
            Dim dtEdition As Date

            Dim f As Facture = e.DataEntity.Facture

            strCheptel1 = f.Tiers.FormattedNumeroTiers
            ' Totals are recalculated before anything is written, so every Net amount read below
            ' matches the current article list.
            f.RecalculTotaux()

            ' With no recorded contribution-call edition the date is today; otherwise it is the
            ' date of that edition's initial tracking record, so a reprint shows the first print
            ' date.
            dtEdition = If(f.EditionAppelCotisation Is Nothing, Date.Now, f.EditionAppelCotisation.SuiviInitial.DateHeureEdition)
            With e.Document
                'En-tête
                .BookmarkSetTexte("DtEdition", dtEdition.ToShortDateString())
                .BookmarkSetTexte("Cheptel1", strCheptel1)
                .BookmarkSetTexte("NomEleveur", f.Destinataire1)
                .BookmarkSetTexte("Adresse", f.AdresseSeuleFormatted.ToPrintString())
                .BookmarkSetTexte("CPVille", f.CodePostalCommune)

                ' Both branches write both reminder bookmarks: blank on the initial edition,
                ' DUPLICATA marks otherwise.
                If e.IsEditionInitiale Then
                    'Ce n'est pas un duplicata
                    .BookmarkSetTexte("Rappel1", "")
                    .BookmarkSetTexte("Rappel2", "")
                Else
                    'c'est un duplicata
                    .BookmarkSetTexte("Rappel1", "DUPLICATA")
                    .BookmarkSetTexte("Rappel2", "[DUPLICATA]")
                End If

                .BookmarkSetTexte("Annee1", f.Annee.Notation4Chiffres)
                .BookmarkSetTexte("Annee2", f.Annee.Notation4Chiffres)
                .BookmarkSetTexte("Annee3", f.Annee.Notation4Chiffres)

                'Partie centrale (Numéro de la facture, Type paiement, échéance...)
                strNumeroFacture = "{0}-EDE{1}".ToFormatInvariant(
                    f.NumeroOrdre.ToNumberFixedString(4),
                    f.Annee.Notation2Chiffres)

                ' The order number, fixed to four characters, and the two-digit year are joined by
                ' "-EDE"; order 12 in 2008 gives 0012-EDE08 if the fixed string is zero-padded.
                .BookmarkSetTexte("NumFact1", strNumeroFacture)
                .BookmarkSetTexte("NumFact2", strNumeroFacture)
                .BookmarkSetTexte("NumFactSeul", f.NumeroOrdre.ToNumberFixedString(4))
                .BookmarkSetTexte("DtLimite", f.DateLimitePaiement.ToShortDateString())

                'Partie basse (Coupon détachable)
                .BookmarkSetTexte("Cheptel2", strCheptel1)
                .BookmarkSetTexte("NomEleveur2", f.Destinataire1)
                .BookmarkSetTexte("CPVille2", f.CodePostalCommune)

                'Nettoyage des tableaux
                NettoyageTableaux(e.Document)

                'Articles
                If (f.Articles.Count > 1) Then
                    ' After cleanup the only data row is row 2, so Count - 1 rows are added
                    ' beneath it: with 3 articles, two rows are added and data fills rows 2 to 4.
                    ' With one article nothing is added; with none, row 2 stays empty.
                    .TableauAjouterLignesDessous("Tableau_Articles", 2, f.Articles.Count - 1)
                End If

                Dim i As Integer = 0
                ' One format serves every row, N2 when the collection reports decimal quantities
                ' and N0 otherwise, so the quantity column stays uniform.
                Dim strNumberFormat As String = If(f.Articles.NombreElementsContainsDecimales, "N2", "N0")
                For Each a In f.Articles
                    If String.IsNullOrEmpty(a.Observations) Then
                        .TableauSetValeurCellule("Tableau_Articles", 2 + i, 1,
                            "{0} {1}".ToFormatInvariant(a.NombreElement.ToCustomString(strNumberFormat), a.TarifArticleLibelle))
                    Else
                        .TableauSetValeurCellule("Tableau_Articles", 2 + i, 1,
                            "{0} {1}{2}({3})".ToFormatInvariant(a.NombreElement.ToCustomString(strNumberFormat), a.TarifArticleLibelle, vbCrLf, a.Observations))
                    End If
                    ' Columns 2 to 6 take unit price before tax, net before tax, VAT rate, VAT and
                    ' net with tax; i starts at 0, so article k lands on row 2 + k.
                    .TableauSetValeurCellule("Tableau_Articles", 2 + i, 2, a.TarifArticleMontantUnitHT.ToCurrencyString(2))
                    .TableauSetValeurCellule("Tableau_Articles", 2 + i, 3, a.Net.HT.ToCurrencyString(2))
                    .TableauSetValeurCellule("Tableau_Articles", 2 + i, 4, a.TarifArticleTauxTva.ToCustomString("#0.00 %"))
                    .TableauSetValeurCellule("Tableau_Articles", 2 + i, 5, a.Net.Tva.ToCurrencyString(2))
                    .TableauSetValeurCellule("Tableau_Articles", 2 + i, 6, a.Net.Ttc.ToCurrencyString(2))
                    i += 1
                Next
                ' Only column 6 of the total row is filled, with the invoice's total including
                ' tax, which the coupon bookmarks repeat.
                .TableauSetValeurCellule("Tableau_Total", 1, 6, f.Net.Ttc.ToCurrencyString(2))

                'Coupon détachable
                .BookmarkSetTexte("MontantCoupon", f.Net.Ttc.ToCurrencyString(2))

                .BookmarkSetTexte("Montant2", f.Net.Ttc.ToCurrencyString(2))

            End With

            e.Handled = True

        End Sub

        Protected Overrides Sub OnDocumentResetWrittenData(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            If (e Is Nothing) Then Throw New ArgumentNullException("e")
            MyBase.OnDocumentResetWrittenData(e)

            ' Only the tables are restored here; no bookmark is touched.
            NettoyageTableaux(e.Document)
            e.Handled = True
        End Sub

        Private Shared Sub NettoyageTableaux(ByVal doc As WordDocument)
            With doc
                ' Rows are deleted from the last down to row 3, so each deletion leaves lower
                ' indices unchanged; with 5 rows, rows 5, 4 and 3 go, and with 2 or fewer the loop
                ' does not run. Row 2 is emptied instead, because new rows are added beneath it.
                For i As Integer = .TableauNombreLignes("Tableau_Articles") To 3 Step -1
                    .TableauSupprimeLigne("Tableau_Articles", i)
                Next
                .TableauEffaceContenuLigne("Tableau_Articles", 2)
                .TableauEffaceContenuLigne("Tableau_Total", 1)
            End With
        End Sub

#End Region

    End Class

#End Region

End Namespace
