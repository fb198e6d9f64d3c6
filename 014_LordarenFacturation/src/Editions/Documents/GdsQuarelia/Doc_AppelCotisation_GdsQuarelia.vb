' Builds a contribution-call invoice by filling a Word template's form fields and tables from a
' Cotisation and its invoice. OnLoadingDocuments picks the template file. OnDocumentBeginWriteData
' then stops early when the barcode font is missing, skips types with optional articles, and works
' out the reminder rank. It then fills the header, payment-slip, article, VAT and total sections.
' NettoyageTableaux is used both before rows are added and by OnDocumentResetWrittenData. Either
' way it returns each table to its header plus a single empty data row, and every row index in the
' write step assumes that layout.
Option Explicit On
Option Strict On
Imports CB = GallaTor
Namespace Editions.Documents.GdsQuarelia
#Region "Namespace : Lordaren.Facturation.Editions.Documents"
#Region "Doc_AppelCotisation_GdsQuarelia"
''' <summary>
''' Appel de cotisation - GDS Quarelia
''' </summary>
Friend NotInheritable Class Doc_AppelCotisation_GdsQuarelia
    Inherits Lordaren.Core.Editions.LordarenWordDocument(Of Lordaren.Facturation.Objets.Cotisation)

    ''' <summary>
    ''' Fixed label for this edition, returned whatever the data.
    ''' </summary>
    Public Overrides ReadOnly Property Description() As String
        Get
            Return "Appel de cotisation - GDS Quarelia"
        End Get
    End Property

    ''' <summary>
    ''' The number of copies is only passed to the base document; nothing here reads it again.
    ''' </summary>
    Public Sub New(ByVal nombreExemplaires As Int32)
        MyBase.New(nombreExemplaires)
    End Sub

    Protected Overrides Sub OnLoadingDocuments(ByVal e As CB.Objets.Editions.LoadingDocumentsInteropEventArgs)
        MyBase.OnLoadingDocuments(e)
        If e Is Nothing Then Throw New ArgumentNullException("e")
        ' The template path is built under the base ModeleDirectory, so the file must sit in its
        ' Cotisation subfolder.
        e.ModeleFileName = Me.ModeleDirectory & "\Cotisation\COTIS_GdsQuarelia_Facture.doc"
    End Sub

    ''' <summary>
    ''' Reads the cotisation, its type, invoice and accounting record, plus the department derived
    ''' from the third-party number, before any check runs.
    ''' </summary>
    Protected Overrides Sub OnDocumentBeginWriteData(ByVal e As CB.Objets.Editions.DocumentWriteDataEventArgs(Of Lordaren.Facturation.Objets.Cotisation, CB.Office.Interop.WordDocument))
        MyBase.OnDocumentBeginWriteData(e)
        If e Is Nothing Then Throw New ArgumentNullException("e")

        Dim maintenant As Date
        Dim cotisation = e.DataEntity
        Dim typeCotisation = cotisation.TypeCotisation
        Dim facture = cotisation.Facture
        Dim departement = facture.NumeroTiers.ToDepartement
        Dim comptabilite = cotisation.Comptabilite

        ' The formatted herd number is computed once and written to three separate fields on the
        ' letter and the slip.
        Dim cheptel = facture.Tiers.FormattedNumeroTiers

        ' The barcode field needs this font to print. Checking it first cancels the edition before
        ' any field is written.
        If CB.Common.WindowsFont.CheckFont("Code 128") = False Then
            Call CB.UI.Core.UserMessage.MessageCritical("Edition impossible", "L'édition de cet appel de cotisation n'est pas possible car la police 'Code 128' n'est pas installée correctement sur votre poste.")
            e.Cancel = True
            Exit Sub
        End If
        ' Types with optional articles are cancelled here. Execution still reaches the final
        ' Handled = True, so the base treats the event as handled.
        If typeCotisation.AvecArticleFacultatif = True Then
            e.Cancel = True
        Else
            ' Totals are recalculated before Net, Articles and GroupesTva are read below, so the
            ' tables and the slip amount agree.
            facture.RecalculTotaux()
            ' ============== Initialisation Num Edition ==============
            Dim numConsultation As Byte
            ' Works out the reminder rank. With no previous contribution-call edition, the rank is
            ' 0 (the original call) and today's date is used. A new edition or new print taken
            ' from history reuses the stored rank and date. Otherwise the rank is one past the
            ' last follow-up, e.g. last rank 1 gives rank 2.
            If facture.EditionAppelCotisation Is Nothing Then
                maintenant = Date.Now
                numConsultation = 0
            ElseIf e.ModeEdition = CB.Objets.Editions.ModeEditionDocument.NouvelleEdition Or e.ModeEdition = CB.Objets.Editions.ModeEditionDocument.NouvellesImpressions Then
                numConsultation = e.EditHistoView.Rang
                maintenant = e.EditHistoView.DateHeureEdition
            Else
                maintenant = Date.Now
                ' CByte raises OverflowException if the last rank plus one exceeds 255.
                numConsultation = CByte(facture.EditionAppelCotisation.DernierSuivi.Rang + 1)
            End If
            '===============================================
            Dim libRang As String
            Dim libExposant As String
            Dim libTypeEdition As String
            ' Labels printed in both rank areas. Rank 0 leaves all three empty. Rank 1 gives "1",
            ' "er", "RAPPEL". Rank 3 gives "3", "ème", "RAPPEL".
            Select Case numConsultation
                Case 0
                    libRang = ""
                    libExposant = ""
                    libTypeEdition = ""
                Case 1
                    libRang = numConsultation.ToNumberString
                    libExposant = "er"
                    libTypeEdition = "RAPPEL"
                Case Else
                    libRang = numConsultation.ToNumberString
                    libExposant = "ème"
                    libTypeEdition = "RAPPEL"
            End Select

            '==========================================================================================================================================
            Const MODE_SELECTION_LB As String = "LB"
            Const MODE_SELECTION_SQ As String = "SQ"
            Const MODE_SELECTION_DTOC As String = "DTOC"
            '==========================================================================================================================================
            ' --------- Libellé de l'espèce : Bovins / Ovins/Caprins --------------
            Dim libEspece As String
            ' Species label from the type's species reference value; any code other than BO or OC
            ' prints the marker text instead.
            Select Case cotisation.TypeCotisation.Espece.ValRef
                Case "BO"
                    libEspece = "Bovins"
                Case "OC"
                    libEspece = "Ovins/Caprins"
                Case Else
                    libEspece = "#ERROR#"
            End Select
            '==========================================================================================================================================
            With e.Document
                ' Each field name must exist in the template's form fields; the same values are
                ' written again further down for the slip sections.
                .FormFieldSetValue("Cheptel1", cheptel)                                                                                         '8    - Formulaire
                .FormFieldSetValue("NumFact1", facture.LibelleNumeroOrdreComplet)                                                               '10   - Formulaire
                .FormFieldSetValue("Rg1", libRang)                                                                                              '12,1 - Formulaire
                .FormFieldSetValue("Exp1", libExposant)                                                                                         '12,2 - Formulaire
                .FormFieldSetValue("Rap1", libTypeEdition)                                                                                      '12,3 - Formulaire
                .FormFieldSetValue("NomEleveur", facture.Destinataire1)                                                                         '13   - Formulaire
                .FormFieldSetValue("Adresse", facture.AdresseSeuleFormatted.ToPrintString)                                                      '14   - Formulaire
                .FormFieldSetValue("CPVille", facture.CodePostalCommune)                                                                        '15   - Formulaire
                .FormFieldSetValue("DtEdition", maintenant.ToShortDateString)                                                                   '16   - Formulaire
                .FormFieldSetValue("Annee1", facture.Annee.Notation4Chiffres)                                                                   '18,1 - Formulaire
                .FormFieldSetValue("Espece1", libEspece)                                                                                        '18,2
                '==========================================================================================================================================
                Dim coefDcl = "N2"
                ' Number format for the animal count in the calculation-basis text: two decimals
                ' unless the type rounds the count, then none.
                If typeCotisation.NombreBovinsArrondi Then coefDcl = "N0"
                Dim InfoBaseCalcul1 As String
                ' Wording depends on the selection mode. LB cites the count on the last day of the
                ' year before the cotisation's year. SQ cites the average herd of that previous
                ' year. DTOC uses fixed text without a count.
                Select Case cotisation.CodeModeSelection
                    Case MODE_SELECTION_LB
                        InfoBaseCalcul1 = ("au nombre de bovins présents dans votre cheptel au {0}, soit {1:" & coefDcl & "} bovins").ToFormat((cotisation.Annee - 1).DernierJour.ToShortDateString, cotisation.NombreBovins)
                    Case MODE_SELECTION_SQ
                        InfoBaseCalcul1 = ("à l'effectif moyen de votre cheptel en {0}, soit {1:" & coefDcl & "} bovins").ToFormat((cotisation.Annee - 1).Notation4Chiffres, cotisation.NombreBovins)
                    Case MODE_SELECTION_DTOC
                        InfoBaseCalcul1 = "au total de reproducteurs (ovins + caprins) déclarés lors du dernier recensement annuel"
                    Case Else
                        ' For an unknown mode, a message is shown and the method returns. Fields
                        ' already set above stay in the document, and Handled is not set.
                        Call CB.UI.Core.UserMessage.MessageCritical("Edition impossible", "Cette édition ne gère pas le mode de sélection '{0}'.".ToFormatInvariant(cotisation.CodeModeSelection))
                        Exit Sub
                End Select
                .FormFieldSetValue("LibBaseCalcul", InfoBaseCalcul1)                                                                            '18,3
                ' The original call uses the invoice's own payment deadline. A reminder uses the
                ' edition date plus the number of days DonneDelaiPaiementRappel returns for that
                ' rank, e.g. 15 days added to the edition date when it returns 15.
                If numConsultation = 0 Then
                    .FormFieldSetValue("DtLimite", facture.DateLimitePaiement.ToShortDateString)                                                '20  - Formulaire
                Else
                    .FormFieldSetValue("DtLimite", maintenant.AddDays(Lordaren.Facturation.Objets.Cotisation.DonneDelaiPaiementRappel(numConsultation)).ToShortDateString) '20 - Formulaire
                End If
                .FormFieldSetValue("Cheptel2", cheptel)                                                                                         '24   - Formulaire
                .FormFieldSetValue("NumFactSeul", facture.LibelleNumeroOrdreComplet)                                                            '27   - Formulaire
                '==========================================================================================================================================
                '30   - Formulaire : RIB
                Dim infosCompta = comptabilite.GetOptions(Date.Now())
                ' Bank details come from the accounting options valid at the current time, not at
                ' the edition date used elsewhere.
                .FormFieldSetValue("Iban", infosCompta.Iban)
                .FormFieldSetValue("Bic", infosCompta.Bic)
                '==========================================================================================================================================
                If cotisation.Campagne = 2015 And departement = 67 Then                                                     '31
                    ' The warning text appears only for one specific campaign and department
                    ' combination. Every other case writes an empty string, so the template
                    ' placeholder is blanked.
                    .FormFieldSetValue("txtAvertissement", "ATTENTION : NOUVEAU COMPTE BANCAIRE !")
                Else
                    .FormFieldSetValue("txtAvertissement", String.Empty)
                End If
                '==========================================================================================================================================
                Dim InfoGDS1 As String
                Dim InfoGDS2 As String
                ' Both texts start empty, so a species code other than OC or BO leaves both fields
                ' blank.
                InfoGDS1 = String.Empty
                InfoGDS2 = String.Empty
                ' --------- InfoGDS1 ---------------------
                If cotisation.CodeEspece = "OC" Then
                    ' Ovine and caprine calls get both the role paragraph and the consent
                    ' paragraph.
                    InfoGDS1 += "Le G.D.S représente les intérêts collectifs des éleveurs auprès de l’Administration vétérinaire. La cotisation permet de vous tenir informé des règles sanitaires et vous assure la gratuité des analyses de dépistage des maladies règlementées. "
                    InfoGDS2 += "Par mon adhésion, j’accepte que les laboratoires vétérinaires transmettent mes résultats d’analyses au G.D.S. Le G.D.S s’engage à respecter la confidentialité des résultats. "
                End If
                ' Bovine calls fill only the first text, with their own consent wording; the
                ' second stays empty.
                If cotisation.CodeEspece = "BO" Then
                    InfoGDS1 += "Par mon adhésion, j’accepte que le laboratoire L2A ainsi que les laboratoires laitiers me transmettent mes résultats par mail et transmettent mes résultats d’analyses au G.D.S. Le G.D.S s’engage à respecter la confidentialité des résultats. "
                End If

                ' CodeEspece drives these texts, while the species label above comes from
                ' TypeCotisation.Espece; the two are read from different properties.
                .FormFieldSetValue("InfoGDS1", InfoGDS1)                                                                        '32,1
                .FormFieldSetValue("InfoGDS2", InfoGDS2)                                                                        '32,2 - Formulaire
                '==========================================================================================================================================
                .FormFieldSetValue("Annee2", facture.Annee.Notation4Chiffres)                                                   '33,1 - Formulaire
                ' The second area repeats the year, species and rank labels computed earlier.
                .FormFieldSetValue("Espece2", libEspece)                                                                        '33,2
                .FormFieldSetValue("Rg2", libRang)                                                                              '33,3
                .FormFieldSetValue("Exp2", libExposant)                                                                         '33,4
                .FormFieldSetValue("Rap2", libTypeEdition)                                                                      '33,5
                '==========================================================================================================================================
                .FormFieldSetValue("Cheptel3", cheptel)                                                                         '34,1 - Formulaire
                ' The payment-slip block repeats the identity fields and adds the amount including
                ' tax.
                .FormFieldSetValue("NomEleveur1", facture.Destinataire1)                                                        '34,2 - Formulaire
                .FormFieldSetValue("NumFact2", facture.LibelleNumeroOrdreComplet)                                               '34,3 - Formulaire
                .FormFieldSetValue("Annee3", facture.Annee.Notation4Chiffres)                                                   '34,4 - Formulaire
                .FormFieldSetValue("MontantTalon", facture.Net.Ttc.ToCurrencyString)                                            '34,5 - Formulaire : Talon
                ' This sequence prints as a barcode through the Code 128 font checked at the
                ' start.
                .FormFieldSetValue("CodeBarre", cotisation.SequenceCodeBarrePourImpression)                                     '34,6 - Formulaire
                '==========================================================================================================================================
                ' TABLEAUX : articles et TVA
                Call NettoyageTableaux(e.Document)
                ' The tables are cleaned first, so each starts with one data row at index 2. Count
                ' - 1 rows are then added below it. For example, 3 articles add 2 rows, giving
                ' rows 2, 3 and 4.
                If facture.Articles.Count > 1 Then
                    .TableauAjouterLignesDessous("Tableau_Articles", 2, facture.Articles.Count - 1)
                End If
                If facture.GroupesTva.Count > 1 Then
                    .TableauAjouterLignesDessous("Tableau_TVA", 2, facture.GroupesTva.Count - 1)
                End If
                '====== TABLEAU ARTICLES : Le Détail des lignes d'Article =======================
                Dim i As Int32 = 0
                ' Counts show two decimals when any article count has decimals, and none
                ' otherwise, so the whole column shares one format.
                Dim decimalesNbElement = If(facture.Articles.NombreElementsContainsDecimales, "N2", "N0")
                ' The article at position i goes to row 2 + i, matching the rows added above.
                For Each art As Lordaren.Facturation.Objets.Article In facture.Articles
                    ' Colonne 1 : Nombre
                    .TableauSetValeurCellule("Tableau_Articles", 2 + i, 1, art.NombreElement.ToCustomString(decimalesNbElement))        '33
                    ' Colonne 2 : Libellé
                    If String.IsNullOrEmpty(art.Observations) Then
                        .TableauSetValeurCellule("Tableau_Articles", 2 + i, 2, art.TarifArticleLibelle)                                 '33
                    Else
                        ' Observations go on a second line in parentheses; vbCr starts a new
                        ' paragraph inside the Word cell.
                        .TableauSetValeurCellule("Tableau_Articles", 2 + i, 2, ("{0}" & vbCr & "({1})").ToFormatInvariant(art.TarifArticleLibelle, art.Observations))      '33
                    End If
                    ' Colonne 3 : Prix U. H.T.
                    .TableauSetValeurCellule("Tableau_Articles", 2 + i, 3, art.TarifArticleMontantUnitHT.ToCurrencyString)          '33
                    ' Colonne 4 : Montant H.T.
                    .TableauSetValeurCellule("Tableau_Articles", 2 + i, 4, art.Net.Ht.ToCurrencyString)                             '33
                    ' Colonne 5 : Code TVA
                    .TableauSetValeurCellule("Tableau_Articles", 2 + i, 5, art.TarifArticleCodeTva)                                 '33
                    i += 1
                Next
                '====== TABLEAU TVA : Les lignes de TVA =========================================
                Dim groupesTva As New List(Of Lordaren.Facturation.Objets.GroupeTva)
                ' The VAT groups are held in a dictionary keyed by integer. Their values are
                ' copied into a list so they can be sorted with GroupeTva's default comparison
                ' before printing.
                For Each kvp As KeyValuePair(Of Int32, Lordaren.Facturation.Objets.GroupeTva) In facture.GroupesTva
                    groupesTva.Add(kvp.Value)
                Next
                groupesTva.Sort()
                i = 0
                For Each tva In groupesTva
                    ' Columns hold the VAT code, taxable base, rate as a percentage and tax
                    ' amount, one group per row starting at row 2.
                    .TableauSetValeurCellule("Tableau_TVA", 2 + i, 1, tva.CodeTva)                   '43
                    .TableauSetValeurCellule("Tableau_TVA", 2 + i, 2, tva.TotalHT.ToCurrencyString)   '43
                    .TableauSetValeurCellule("Tableau_TVA", 2 + i, 3, tva.TauxTva.ToPourcentString)   '43
                    .TableauSetValeurCellule("Tableau_TVA", 2 + i, 4, tva.TotalTva.ToCurrencyString)  '43
                    i += 1
                Next
                '====== TOTAUX ==================================================================
                .TableauSetValeurCellule("Tableau_Total", 1, 2, facture.Net.Ht.ToCurrencyString)   '47
                ' The totals table holds one value per row in column 2: excluding tax, tax, and
                ' including tax.
                .TableauSetValeurCellule("Tableau_Total", 2, 2, facture.Net.Tva.ToCurrencyString)  '47
                .TableauSetValeurCellule("Tableau_Total", 3, 2, facture.Net.Ttc.ToCurrencyString)  '47
            End With
        End If
        ' Reached after a normal fill and after the optional-article cancel, but not after the
        ' early font or selection-mode exits.
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Returns the tables to their template layout so a later write can add rows again from a known
    ''' state.
    ''' </summary>
    Protected Overrides Sub OnDocumentResetWrittenData(ByVal e As CB.Objets.Editions.DocumentWriteDataEventArgs(Of Lordaren.Facturation.Objets.Cotisation, CB.Office.Interop.WordDocument))
        MyBase.OnDocumentResetWrittenData(e)
        If e Is Nothing Then Throw New ArgumentNullException("e")
        Call NettoyageTableaux(e.Document)
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Used by both the write step and the reset step, so both rely on the same table layout.
    ''' </summary>
    Private Shared Sub NettoyageTableaux(doc As CB.Office.Interop.WordDocument)
        With doc
            '---- TABLEAU : articles ----
            For i = .TableauNombreLignes("Tableau_Articles") To 3 Step -1
                ' Rows are deleted from the last one down to row 3, so indices not yet visited
                ' stay valid. With only two rows, the loop does nothing.
                .TableauSupprimeLigne("Tableau_Articles", i)
            Next
            ' Row 2 is kept as the single data row and only its content is cleared.
            .TableauEffaceContenuLigne("Tableau_Articles", 2)
            '---- TABLEAU : TVA ----
            For i = .TableauNombreLignes("Tableau_TVA") To 3 Step -1
                ' The same bottom-up deletion keeps row 2 as the only VAT data row.
                .TableauSupprimeLigne("Tableau_TVA", i)
            Next
            ' The VAT data row keeps its cells but loses its values.
            .TableauEffaceContenuLigne("Tableau_TVA", 2)
            ' Only the value column of the totals is cleared; the labels in column 1 remain.
            .TableauEffaceContenuColonne("Tableau_Total", 2)
        End With
    End Sub

End Class
#End Region
#End Region
End Namespace
