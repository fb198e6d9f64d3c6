' Builds the Word receipt for an invoice (Facture) from the CARAE_Recu.doc template.
' OnLoadingDocuments selects the template, and OnDocumentBeginWriteData fills the form fields and
' three tables (articles, TVA groups, totals) from the invoice. The Articles and TVA tables keep a
' header row and a single data row 2 between writes. NettoyageTableaux restores that shape both
' before each write and on reset, and rows are then added below row 2 to match the number of
' items.
Imports GallaTor.Extensions
Imports Lordaren.Core.Editions
Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.Elevage.Objets.Editions
Imports Lordaren.Facturation.Objets
Imports Lordaren.InterServices.Objets
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Editions
Imports GallaTor.Office.Interop

Namespace Editions.Documents.FenbeLor

    ''' <summary>
    ''' Représente le Document Word de Reçu puis Facture Acquittée associé à un <see cref="Facture">Facture</see> de Facturation - LordaRen (FenbeLor).
    ''' </summary>
    Friend NotInheritable Class Doc_Recu
        Inherits LordarenWordDocument(Of Facture)

        ''' <summary>
        ''' Initialise une nouvelle instance de <see cref="Doc_Recu"/>.
        ''' </summary>
        ''' <param name="nombreExemplaires">Indique le nombre d'exemplaire sur le document.</param>
        Public Sub New(nombreExemplaires As Integer)
            ' The number of copies is passed unchanged to the base document.
            MyBase.New(nombreExemplaires)
        End Sub

        ''' <summary>
        ''' Représente la description du document ('Reçu Chambre de région').
        ''' </summary>
        Public Overrides ReadOnly Property Description As String
            Get
                Return "Reçu Chambre de région"
            End Get
        End Property

        ''' <summary>
        ''' Runs the base handling first and sets the template path afterwards, so this path is the
        ''' one left in e.ModeleFileName.
        ''' </summary>
        Protected Overrides Sub OnLoadingDocuments(e As LoadingDocumentsInteropEventArgs)
            If e Is Nothing Then
                Throw New ArgumentNullException("e")
            End If
            MyBase.OnLoadingDocuments(e)
            e.ModeleFileName = ModeleDirectory & "\Facturation\CARAE_Recu.doc"
        End Sub

        ''' <summary>
        ''' Fills the receipt for one invoice and sets e.Handled so the write is treated as done by
        ''' this override.
        ''' </summary>
        Protected Overrides Sub OnDocumentBeginWriteData(e As DocumentWriteDataEventArgs(Of Facture, WordDocument))
            If e Is Nothing Then
                Throw New ArgumentNullException("e")
            End If
            MyBase.OnDocumentBeginWriteData(e)
            Dim dataEntity As Facture = e.DataEntity
            Dim Prestation As Prestation = dataEntity.Prestation
            Dim FormattedNumeroTiers As String = dataEntity.Tiers.FormattedNumeroTiers
            ' Stays Nothing unless the tiers is typed Cheptel and the TryCast succeeds; in every
            ' other case the invoice's own address is used below.
            Dim cheptel As Cheptel = Nothing
            ' Partie adhérent (gauche de l'édition)
            If dataEntity.Tiers.NumeroTiers.TypeTiers = TypeTiersEnum.Cheptel Then
                cheptel = TryCast(dataEntity.Tiers, Cheptel)
            End If
            ' Picks the left-hand address: a Cheptel tiers gives its AdresseCourrier, and anything
            ' else falls back to the invoice cast as IAdresse.
            Dim adr As IAdresse = If(cheptel Is Nothing, DirectCast(dataEntity, IAdresse), cheptel.AdresseCourrier)
            ' Partie droite de l'édition
            dataEntity.RecalculTotaux()
            ' A receipt that has not been printed yet shows today's date. Once EditionRecu exists,
            ' the date of its initial print is reused, so reprints keep the original edition date.
            Dim dtEdition As Date = If(dataEntity.EditionRecu Is Nothing, Date.Now, dataEntity.EditionRecu.SuiviInitial.DateHeureEdition)
            With e.Document
                ' Encadre numéro de la facture
                .FormFieldSetValue("NumRecu", dataEntity.LibelleNumeroOrdreComplet)
                Dim cmd = dataEntity.Commande
                ' Without an order, the field shows " - " rather than being left as the template
                ' text.
                If cmd Is Nothing Then
                    .FormFieldSetValue("NumCommande", " - ")
                Else
                    .FormFieldSetValue("NumCommande", cmd.LibelleNumeroCommandeComplet)
                End If
                .FormFieldSetValue("DtSaisie", dataEntity.DateCreation.ToShortDateString)
                .FormFieldSetValue("NomEleveur", adr.Destinataire1)
                .FormFieldSetValue("Adresse", adr.AdresseSeuleFormatted.ToPrintString)
                .FormFieldSetValue("CPVille", adr.CodePostalCommune)
                .FormFieldSetValue("DtEdition", dtEdition.ToShortDateString)
                .FormFieldSetValue("NumTiers", FormattedNumeroTiers)
                ' The accounting code is wrapped in parentheses, so a code ABC prints as "(ABC)";
                ' an empty or null code writes an empty string.
                If String.IsNullOrEmpty(dataEntity.Tiers.CodeBellemex) Then
                    .FormFieldSetValue("NumCompta", "")
                Else
                    .FormFieldSetValue("NumCompta", "(" & dataEntity.Tiers.CodeBellemex & ")")
                End If
                ' The "Fact" fields take the billing address from the invoice itself, which may
                ' differ from the mailing address chosen in adr.
                .FormFieldSetValue("NomEleveurFact", dataEntity.Destinataire1)
                .FormFieldSetValue("AdresseFact", dataEntity.AdresseSeuleFormatted.ToPrintString)
                .FormFieldSetValue("CPVilleFact", dataEntity.CodePostalCommune)
                Dim libelleTypeRecu As String
                ' The month label is appended only when present, for example "<prestation label> -
                ' <LibelleAnneeMoisCL>".
                If String.IsNullOrEmpty(dataEntity.LibelleAnneeMoisCL) Then
                    libelleTypeRecu = Prestation.LibellePrestationForPrint
                Else
                    libelleTypeRecu = Prestation.LibellePrestationForPrint & " - " & dataEntity.LibelleAnneeMoisCL
                End If
                .FormFieldSetValue("TypeRecu", libelleTypeRecu)
                ' Only the first payment is printed. When it is Nothing, DtPaiement and
                ' ModePaiement are not written at all.
                Dim pmt = dataEntity.Paiements(0)
                If pmt IsNot Nothing Then
                    .FormFieldSetValue("DtPaiement", pmt.DatePaiement.ToShortDateString)
                    .FormFieldSetValue("ModePaiement", pmt.LibelleTypePaiement)
                End If
                ' Enlève les lignes ajoutées aux tableaux
                NettoyageTableaux(e.Document)
                ' Récapitulatif des articles
                If dataEntity.Articles.Count > 1 Then
                    ' Row 2 already exists, so Count - 1 rows are added below it; 4 articles add 3
                    ' rows and fill rows 2 to 5. With 0 or 1 article nothing is added.
                    .TableauAjouterLignesDessous("Tableau_Articles", 2, dataEntity.Articles.Count - 1)
                End If
                If dataEntity.GroupesTva.Count > 1 Then
                    .TableauAjouterLignesDessous("Tableau_TVA", 2, dataEntity.GroupesTva.Count - 1)
                End If
                Dim compteur As Integer = 0
                ' A single pattern is chosen for the whole column: N2 when the articles report
                ' decimal quantities, N0 otherwise.
                Dim pattern As String = If(dataEntity.Articles.NombreElementsContainsDecimales, "N2", "N0")
                For Each a In dataEntity.Articles
                    .TableauSetValeurCellule("Tableau_Articles", 2 + compteur, 1, a.NombreElement.ToCustomString(pattern))
                    ' The observation goes into the label cell on a new line (vbCr) unless it is
                    ' empty or the prestation category is CLAIT.
                    If String.IsNullOrEmpty(a.Observations) Or dataEntity.CodeCategoriePrestation = "CLAIT" Then
                        .TableauSetValeurCellule("Tableau_Articles", 2 + compteur, 2, a.TarifArticleLibelle)
                    Else
                        .TableauSetValeurCellule("Tableau_Articles", 2 + compteur, 2, ("{0}" & vbCr & "({1})").ToFormatInvariant(a.TarifArticleLibelle, a.Observations))
                    End If
                    ' Columns 3 to 5 hold the unit price excl. tax, the net amount excl. tax and
                    ' the TVA code of the tariff.
                    .TableauSetValeurCellule("Tableau_Articles", 2 + compteur, 3, a.TarifArticleMontantUnitHT.ToCurrencyString(2))
                    .TableauSetValeurCellule("Tableau_Articles", 2 + compteur, 4, a.Net.HT.ToCurrencyString(2))
                    .TableauSetValeurCellule("Tableau_Articles", 2 + compteur, 5, a.TarifArticleCodeTva)
                    compteur += 1
                Next
                ' Récapitulatif des groupes tva
                Dim LstGroupes As New List(Of GroupeTva)
                ' GroupesTva is enumerated as key/value pairs, so the values are copied into a
                ' list to give them a defined order.
                For Each item In dataEntity.GroupesTva
                    LstGroupes.Add(item.Value)
                Next
                ' Rows follow GroupeTva's own comparison rather than the enumeration order of
                ' GroupesTva.
                LstGroupes.Sort()
                ' The counter is reused for the TVA table and starts again at row 2.
                compteur = 0
                For Each item In LstGroupes
                    .TableauSetValeurCellule("Tableau_TVA", 2 + compteur, 1, item.CodeTva)
                    .TableauSetValeurCellule("Tableau_TVA", 2 + compteur, 2, item.TotalHT.ToCurrencyString(2))
                    .TableauSetValeurCellule("Tableau_TVA", 2 + compteur, 3, item.TauxTva.ToPourcentString(2))
                    .TableauSetValeurCellule("Tableau_TVA", 2 + compteur, 4, item.TotalTva.ToCurrencyString(2))
                    compteur += 1
                Next
                ' Récapitulatif des totaux
                .TableauSetValeurCellule("Tableau_Total", 1, 2, dataEntity.Net.HT.ToCurrencyString(2))
                .TableauSetValeurCellule("Tableau_Total", 2, 2, dataEntity.Net.Tva.ToCurrencyString(2))
                .TableauSetValeurCellule("Tableau_Total", 3, 2, dataEntity.Net.Ttc.ToCurrencyString(2))
            End With
            e.Handled = True
        End Sub

        ''' <summary>
        ''' Clears the tables back to their template shape and marks the reset as handled.
        ''' </summary>
        Protected Overrides Sub OnDocumentResetWrittenData(e As DocumentWriteDataEventArgs(Of Facture, WordDocument))
            If e Is Nothing Then
                Throw New ArgumentNullException("e")
            End If
            MyBase.OnDocumentResetWrittenData(e)
            NettoyageTableaux(e.Document)
            e.Handled = True
        End Sub

        ''' <summary>
        ''' Deletes rows from the last one down to row 3, so removing a row never shifts the index
        ''' of a row still to be deleted; 5 rows delete 5, 4, 3, and 2 rows delete nothing. Row 2 is
        ''' kept but emptied, and the values column of the totals is cleared.
        ''' </summary>
        Private Shared Sub NettoyageTableaux(doc As WordDocument)
            With doc
                For i = .TableauNombreLignes("Tableau_Articles") To 3 Step -1
                    .TableauSupprimeLigne("Tableau_Articles", i)
                Next
                .TableauEffaceContenuLigne("Tableau_Articles", 2)
                For i = .TableauNombreLignes("Tableau_TVA") To 3 Step -1
                    .TableauSupprimeLigne("Tableau_TVA", i)
                Next
                .TableauEffaceContenuLigne("Tableau_TVA", 2)
                .TableauEffaceContenuColonne("Tableau_Total", 2)
            End With
        End Sub


    End Class

End Namespace
