' Produces a cancelled copy of a contribution call for one Facture by filling a Word template.
' OnLoadingDocuments picks the template. OnDocumentBeginWriteData pools the selected articles of
' the invoice's contribution and of its CotisationTransfertAtm, sums their net amounts and groups
' them by VAT. It then writes the header fields and the Articles, TVA and Total tables.
' NettoyageTableaux runs before every write and on reset, leaving each table as a header plus one
' empty row; the row insertion counts rely on that starting shape.
Imports GallaTor.Extensions
Imports Lordaren.Facturation.Objets
Imports GallaTor.Office.Interop

Namespace Editions.Documents.Quarelia
    Friend NotInheritable Class Doc_AppelCotisationTransfertDetteCvoQuarelia
        Inherits Lordaren.Core.Editions.BaseMultiDepartementWordDocument(Of Facture)

        ''' <summary>
        ''' Used only by Description; the constructor rejects Nothing, so Description can
        ''' dereference it without a check.
        ''' </summary>
        Private ReadOnly _Annee As GallaTor.Objets.References.Annee

        ''' <summary>
        ''' The copy count goes to the base before the year is validated, so a null year throws only
        ''' after base construction.
        ''' </summary>
        Public Sub New(ByVal nombreExemplaires As Integer, ByVal annee As GallaTor.Objets.References.Annee)
            MyBase.New(nombreExemplaires)

            If annee Is Nothing Then
                Throw New ArgumentNullException(NameOf(annee))
            End If

            Me._Annee = annee
        End Sub

        Public Overrides ReadOnly Property Description As String
            Get
                Return "COPIE ANNULEE : Appel Cotisation Elevage Quarelia - Année {0}".ToFormatInvariant(Me._Annee.Notation4Chiffres)
            End Get
        End Property

        ''' <summary>
        ''' The base runs before the null check, so a null e reaches the base implementation first.
        ''' </summary>
        Protected Overrides Sub OnLoadingDocuments(e As GallaTor.Objets.Editions.LoadingDocumentsInteropEventArgs)
            MyBase.OnLoadingDocuments(e)

            If e Is Nothing Then
                Throw New ArgumentNullException(NameOf(e))
            End If

            ' Affectation du fichier modèle
            e.ModeleFileName = Me.ModeleDirectory + "\Cotisation\COTIS_DALROLOR_Facture Cvo Annulee.doc"
        End Sub

        Protected Overrides Sub OnDocumentBeginWriteData(e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of Facture, WordDocument))

            MyBase.OnDocumentBeginWriteData(e)

            If e Is Nothing Then
                Throw New ArgumentNullException(NameOf(e))
            End If

            Dim fact As Facture = e.DataEntity

            ' ComplementCotisation and its CotisationTransfertAtm (read further down) are
            ' dereferenced without checks, so both must be set on the invoice.
            Dim cotisation As Cotisation = e.DataEntity.ComplementCotisation

            Dim typeCotisation As TypeCotisation = cotisation.TypeCotisation
            Dim numeroTiers As String = fact.Tiers.FormattedNumeroTiers

            ' Invoice totals are recalculated here, but the printed amounts come from
            ' montantTotalNet, which is summed from the selected articles further down.
            fact.RecalculTotaux()

            ' The edition date comes from the initial tracking record of the contribution call,
            ' not from the current clock, so EditionAppelCotisation must already exist.
            Dim dateEdition As Date = fact.EditionAppelCotisation.SuiviInitial.DateHeureEdition

            Dim especeLibelle As String
            Dim especeMinuscule As String
            Dim especeMinusculePremiereLettreMajuscule As String

            ' Each species code yields three labels: a heading label, a lowercase form for running
            ' text and a short capitalised form. For "BO", the sub-type "FOIP" changes only the
            ' heading label. Any other code puts "#ERROR#" in all three fields, and the document
            ' is still produced.
            Select Case typeCotisation.Espece.ValRef
                Case "BO"
                    especeLibelle = "Bovins"
                    especeMinuscule = "bovine"
                    especeMinusculePremiereLettreMajuscule = "Bovine"

                    If typeCotisation.CodeSousTypeCotisation = "FOIP" Then
                        especeLibelle = "Bovins (Forfait)"
                    End If

                Case "OC"
                    especeLibelle = "Ovins / Caprins"
                    especeMinuscule = "ovine / caprine"
                    especeMinusculePremiereLettreMajuscule = "Ovi./Cap."

                Case Else
                    especeLibelle = "#ERROR#"
                    especeMinuscule = "#ERROR#"
                    especeMinusculePremiereLettreMajuscule = "#ERROR#"
            End Select

            ' Only articles with Selectionne set are kept. The contribution's own articles come
            ' first and the transfer contribution's articles follow, which is also the row order
            ' in the Articles table. Every kept article is registered in groupesTva, so the VAT
            ' lookup in the fill loop always finds its group.
            Dim groupesTva As New GroupeTvaDictionary
            Dim articles As New List(Of CotisationArticle)

            For Each article As CotisationArticle In cotisation.ArticlesTous.Values
                If article.Selectionne Then
                    articles.Add(article)
                    groupesTva.AddArticle(article)
                End If
            Next

            For Each article As CotisationArticle In cotisation.CotisationTransfertAtm.ArticlesTous.Values
                If article.Selectionne Then
                    articles.Add(article)
                    groupesTva.AddArticle(article)
                End If
            Next

            ' Adds up the Net of every kept article. For example, nets of 10.00 and 5.00 HT give a
            ' total of 15.00 HT, and the TTC part of that total is shown in Montant1 and in the
            ' Total table.
            Dim montantTotalNet As New Montant

            For Each article As CotisationArticle In articles
                montantTotalNet.Add(article.Net)
            Next

            With e.Document
                .FormFieldSetValue("Cheptel1", numeroTiers)
                .FormFieldSetValue("NumFact1", fact.LibelleNumeroOrdreComplet)
                .FormFieldSetValue("NomEleveur1", fact.Destinataire1)
                .FormFieldSetValue("Adresse", fact.AdresseSeuleFormatted.ToPrintString)
                .FormFieldSetValue("CPVille1", fact.CodePostalCommune)
                .FormFieldSetValue("DtEdition", dateEdition.ToShortDateString)
                .FormFieldSetValue("Annee1", fact.Annee.Notation4Chiffres)
                .FormFieldSetValue("Espece1", especeLibelle)
                .FormFieldSetValue("Annee2", fact.Annee.Notation4Chiffres)
                .FormFieldSetValue("Espece2", especeMinuscule)
                .FormFieldSetValue("Montant1", montantTotalNet.Ttc.ToCurrencyString)

                ' On supprime toute ligne du tableau autre que la première
                NettoyageTableaux(e.Document)

                ' Ajout des lignes manquantes dans le tableau Articles
                If articles.Count > 1 Then
                    ' After cleaning, row 2 is the only data row, so Count − 1 rows are added
                    ' below it. For example, 3 articles add 2 rows, giving rows 2 to 4. With zero
                    ' articles nothing is added and row 2 stays blank.
                    .TableauAjouterLignesDessous("Tableau_Articles", 2, articles.Count - 1)
                End If

                ' Ajout des lignes manquantes dans le tableau TVA
                If groupesTva.Count > 1 Then
                    .TableauAjouterLignesDessous("Tableau_TVA", 2, groupesTva.Count - 1)
                End If

                Dim i As Integer = 0
                ' The decimal format is chosen from the invoice's Articles collection, not from
                ' the selected list. It gives two decimals when any quantity has a fractional part
                ' and none otherwise.
                Dim formatString As String = If(fact.Articles.NombreElementsContainsDecimales, "N2", "N0")

                ' On remplit le tableau !
                For Each article As CotisationArticle In articles
                    ' Row 2 + i skips the header row. The columns are quantity, label, unit price
                    ' HT, net HT and VAT code.
                    .TableauSetValeurCellule("Tableau_Articles", 2 + i, 1, article.NombreElement.ToCustomString(formatString))
                    If String.IsNullOrEmpty(article.Observations) Then
                        .TableauSetValeurCellule("Tableau_Articles", 2 + i, 2, article.TarifArticleLibelle)
                    Else
                        ' When an observation exists, it goes on a second line of the label cell,
                        ' in parentheses.
                        .TableauSetValeurCellule("Tableau_Articles", 2 + i, 2, ("{0}" & Environment.NewLine & "({1})").ToFormatInvariant(
                                                                                 CObj(article.TarifArticleLibelle), article.Observations))
                    End If
                    .TableauSetValeurCellule("Tableau_Articles", 2 + i, 3, article.TarifArticleMontantUnitHT.ToCurrencyString)
                    .TableauSetValeurCellule("Tableau_Articles", 2 + i, 4, article.Net.HT.ToCurrencyString)
                    ' The VAT code is looked up by the article's TarifArticleCodeIdSecteurTva, the
                    ' key under which AddArticle grouped it.
                    .TableauSetValeurCellule("Tableau_Articles", 2 + i, 5, groupesTva(article.TarifArticleCodeIdSecteurTva).CodeTva)
                    i += 1
                Next

                Dim listeGroupesTva As New List(Of GroupeTva)

                ' The groups are copied out of the dictionary and sorted by GroupeTva's own
                ' comparison, so the TVA rows do not follow dictionary order.
                For Each o As KeyValuePair(Of Integer, GroupeTva) In groupesTva
                    listeGroupesTva.Add(o.Value)
                Next

                listeGroupesTva.Sort()

                i = 0

                For Each groupeTva As GroupeTva In listeGroupesTva
                    .TableauSetValeurCellule("Tableau_TVA", 2 + i, 1, groupeTva.CodeTva)
                    .TableauSetValeurCellule("Tableau_TVA", 2 + i, 2, groupeTva.TotalHT.ToCurrencyString)
                    .TableauSetValeurCellule("Tableau_TVA", 2 + i, 3, groupeTva.TauxTva.ToPourcentString)
                    .TableauSetValeurCellule("Tableau_TVA", 2 + i, 4, groupeTva.TotalTva.ToCurrencyString)
                    i += 1
                Next

                ' The Total table holds HT, VAT and TTC in rows 1 to 3 of column 2.
                .TableauSetValeurCellule("Tableau_Total", 1, 2, montantTotalNet.HT.ToCurrencyString)
                .TableauSetValeurCellule("Tableau_Total", 2, 2, montantTotalNet.Tva.ToCurrencyString)
                .TableauSetValeurCellule("Tableau_Total", 3, 2, montantTotalNet.Ttc.ToCurrencyString)

                .FormFieldSetValue("DtLimite", fact.DateLimitePaiement.ToShortDateString)
                .FormFieldSetValue("Espece3", especeMinusculePremiereLettreMajuscule)
                .FormFieldSetValue("Annee3", fact.Annee.Notation4Chiffres)

                .FormFieldSetValue("NumFactSeul", fact.LibelleNumeroOrdre)
            End With

            e.Handled = True

        End Sub

        ''' <summary>
        ''' Only the tables are reset here; form fields keep their values until the next write
        ''' overwrites them.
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
        ''' Rows are deleted from the last one down to row 3, so each deletion leaves the indexes of
        ''' the rows still to delete unchanged. Row 2 is then emptied rather than removed, because
        ''' the write path inserts new rows beneath it. Column 2 of the Total table is cleared as
        ''' well.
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
