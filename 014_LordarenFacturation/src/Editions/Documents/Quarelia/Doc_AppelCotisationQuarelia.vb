' Fills a Word contribution-call template for one Cotisation at a time, choosing the template and
' description from the year and model number fixed at construction. OnLoadingDocuments picks the
' template file, and OnDocumentBeginWriteData writes each entity's fields and tables or cancels
' entities the chosen model does not cover. OnDocumentResetWrittenData and NettoyageTableaux bring
' the article and VAT tables back to a single data row at index 2. Row insertion depends on that:
' it adds rows below row 2 and writes from row 2 onward, so the tables must be cleaned before any
' new rows are added.
#Region " Imports "

Imports GallaTor.Common
Imports GallaTor.Extensions
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References
Imports GallaTor.Office.Interop
Imports GallaTor.UI.Core
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Objets.References
Imports Lordaren.Core.Editions

#End Region

Namespace Editions.Documents.Quarelia

    Friend NotInheritable Class Doc_AppelCotisationQuarelia
        Inherits BaseMultiDepartementWordDocument(Of Cotisation)

#Region " Fields "

        ''' <summary>
        ''' Required year; the constructor rejects Nothing, and it drives both the template choice
        ''' and the description.
        ''' </summary>
        Private ReadOnly _Annee As Annee
        ''' <summary>
        ''' Model number; the two-argument constructor passes Nothing here. It decides the template
        ''' in 2009, the département filter, the barcode field and the model-0-only fields.
        ''' </summary>
        Private ReadOnly _NumModele As NumeroModeleDocument

#End Region

#Region " Constructors "

        Public Sub New(ByVal nombreExemplaires As Integer, ByVal annee As Annee)
            Me.New(nombreExemplaires, annee, Nothing)
        End Sub

        Public Sub New(ByVal nombreExemplaires As Integer, ByVal annee As Annee, ByVal numModele As NumeroModeleDocument)
            MyBase.New(nombreExemplaires)
            If annee Is Nothing Then Throw New ArgumentNullException("annee")
            _Annee = annee
            _NumModele = numModele
        End Sub

#End Region

#Region " Properties "

        ''' <summary>
        ''' The year selects the label. 2009 has one label per model 1 to 3, 2010 to 2013 share a
        ''' single label whatever the model, and any other year or an unlisted 2009 model returns
        ''' the error text.
        ''' </summary>
        Public Overrides ReadOnly Property Description() As String
            Get
                Select Case _Annee
                    Case 2009
                        If _NumModele = NumeroModeleDocument.Modele1 Then
                            Return "67 - Appel Cotisation Elevage Quarelia - Année {0}".ToFormatInvariant(_Annee.Notation4Chiffres)
                        ElseIf _NumModele = NumeroModeleDocument.Modele2 Then
                            Return "68 - Appel Cotisation Elevage Quarelia - Année {0}".ToFormatInvariant(_Annee.Notation4Chiffres)
                        ElseIf _NumModele = NumeroModeleDocument.Modele3 Then
                            Return "Appel Cotisation Elevage Quarelia - Année {0}".ToFormatInvariant(_Annee.Notation4Chiffres)
                        Else
                            Return "!! ERROR !!"
                        End If

                    Case 2010, 2011, 2012, 2013
                        Return "Appel Cotisation Elevage Quarelia - Année {0}".ToFormatInvariant(_Annee.Notation4Chiffres)

                    Case Else
                        Return "!! ERROR !!"
                End Select

            End Get
        End Property

#End Region

#Region " Methodes "

        ''' <summary>
        ''' The year and model choose the template file under ModeleDirectory\Cotisation. In 2009 a
        ''' model outside 1 to 3, or any year outside 2009 to 2013, leaves ModeleFileName as the
        ''' base call set it.
        ''' </summary>
        Protected Overrides Sub OnLoadingDocuments(ByVal e As LoadingDocumentsInteropEventArgs)
            MyBase.OnLoadingDocuments(e)
            If e Is Nothing Then Throw New ArgumentNullException("e")

            If _Annee = 2009 Then
                If _NumModele = NumeroModeleDocument.Modele1 Then
                    e.ModeleFileName = Me.ModeleDirectory & "\Cotisation\COTIS_DALROLOR_67_Facture.doc"
                ElseIf _NumModele = NumeroModeleDocument.Modele2 Then
                    e.ModeleFileName = Me.ModeleDirectory & "\Cotisation\COTIS_DALROLOR_68_Facture.doc"
                ElseIf _NumModele = NumeroModeleDocument.Modele3 Then
                    e.ModeleFileName = Me.ModeleDirectory & "\Cotisation\COTIS_DALROLOR_Facture.doc"
                End If

            ElseIf _Annee >= 2010 And _Annee <= 2013 Then
                If _NumModele = NumeroModeleDocument.Modele3 Then
                    e.ModeleFileName = Me.ModeleDirectory & "\Cotisation\COTIS_DALROLOR_Facture.doc"
                Else
                    e.ModeleFileName = Me.ModeleDirectory & "\Cotisation\COTIS_DALROLOR_Facture et Modalités de paiement.doc"
                End If

            End If
        End Sub

        ''' <summary>
        ''' Writes one Cotisation into the document. Entities that are not type "F" invoices, or
        ''' that the model's département filter excludes, get Cancel set instead of being written.
        ''' </summary>
        Protected Overrides Sub OnDocumentBeginWriteData(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            MyBase.OnDocumentBeginWriteData(e)
            If e Is Nothing Then Throw New ArgumentNullException("e")

            Dim fac As Facture = e.DataEntity.Facture
            Dim cot As Cotisation = e.DataEntity
            Dim typeCot As TypeCotisation = cot.TypeCotisation

            Dim numTiers As String = fac.Tiers.FormattedNumeroTiers

            If fac.TypeFacture = "F" Then

                Dim okPourTraitement As Boolean
                ' Models 1 and 2 are split by département: model 1 only prints DalteRio holdings
                ' and model 2 only the others. Models 0 and 3 print every holding.
                If _NumModele <> NumeroModeleDocument.Modele0 And Not (_NumModele = NumeroModeleDocument.Modele3) Then
                    If cot.NumeroTiers.ToDepartement() = Departement.DalteRio Then
                        okPourTraitement = (_NumModele = NumeroModeleDocument.Modele1)
                    Else
                        okPourTraitement = (_NumModele = NumeroModeleDocument.Modele2)
                    End If
                Else
                    okPourTraitement = True
                End If

                If okPourTraitement Then

                    ' Only models 0 and 3 print the CodeBarre field, so only they need the Code
                    ' 128 font. Without it the edition is cancelled.
                    If Not GallaTor.Common.WindowsFont.CheckFont("Code 128") And (_NumModele = NumeroModeleDocument.Modele3 Or _NumModele = NumeroModeleDocument.Modele0) Then
                        UserMessage.MessageCritical(
                            "Edition impossible",
                            "L'édition de cet appel de cotisation n'est pas possible car la police 'Code 128' n'est pas installée correctement sur votre poste.")
                        e.Cancel = True
                        ' This exit returns before Handled is set at the end of the method, so on
                        ' a missing font only Cancel is set.
                        Exit Sub
                    End If

                    ' Totals are recalculated before Net, the articles and GroupesTva are read
                    ' below, so the printed amounts match the current lines.
                    fac.RecalculTotaux()

                    Dim rang As Byte
                    Dim dtEd As DateTime
                    ' The rank counts reminders, with 0 meaning the first call. With no prior
                    ' edition it is 0 and dated now. A re-edition of the header reuses the stored
                    ' rank and date so the reprint matches the original. Any other edition is a
                    ' new reminder at the last rank plus one.
                    If fac.EditionAppelCotisation Is Nothing Then
                        dtEd = DateTime.Now
                        rang = 0
                    Else
                        If e.ModeEdition = ModeEditionDocument.ReEditionEnteteOriginal _
                        Or e.ModeEdition = ModeEditionDocument.ReEditionEnteteAjuste Then
                            rang = e.EditHistoView.Rang
                            dtEd = e.EditHistoView.DateHeureEdition
                        Else
                            dtEd = DateTime.Now
                            ' Example: a last tracked rank of 1 gives rank 2, printed as "2ème
                            ' RAPPEL". CByte throws an OverflowException if the last rank is
                            ' already 255.
                            rang = CByte(fac.EditionAppelCotisation.DernierSuivi.Rang + 1)
                        End If
                    End If

                    Dim rg1, exp1, rap1 As String
                    If rang = 0 Then
                        rg1 = ""
                        exp1 = ""
                        rap1 = ""
                    ElseIf rang = 1 Then
                        rg1 = rang.ToNumberString()
                        exp1 = "er"
                        rap1 = "RAPPEL"
                    Else
                        rg1 = rang.ToNumberString()
                        exp1 = "ème"
                        rap1 = "RAPPEL"
                    End If

                    ' Three spellings of the species feed different fields: a full label, a
                    ' lowercase adjective and a short label. The FOIP sub-type suffix is added
                    ' only to the full label, so it appears only in Espece1 and Espece4.
                    Dim espece, especeMin, especeAb As String
                    Select Case typeCot.Espece.ValRef
                        Case "BO"
                            espece = "Bovins"
                            especeMin = "bovine"
                            especeAb = "Bovine"
                            If typeCot.CodeSousTypeCotisation = "FOIP" Then espece &= " (Forfait)"
                        Case "OC"
                            espece = "Ovins / Caprins"
                            especeMin = "ovine / caprine"
                            especeAb = "Ovi./Cap."
                        Case Else
                            espece = "#ERROR#"
                            especeMin = "#ERROR#"
                            especeAb = "#ERROR#"
                    End Select

                    With e.Document
                        ' Form fields are written by name, so each name must exist in the chosen
                        ' template.
                        .FormFieldSetValue("Cheptel1", numTiers)
                        .FormFieldSetValue("NumFact1", fac.LibelleNumeroOrdreComplet)
                        .FormFieldSetValue("Rg1", rg1)
                        .FormFieldSetValue("Exp1", exp1)
                        .FormFieldSetValue("Rap1", rap1)
                        .FormFieldSetValue("NomEleveur1", fac.Destinataire1)
                        .FormFieldSetValue("Adresse", fac.AdresseSeuleFormatted.ToPrintString())
                        .FormFieldSetValue("CPVille1", fac.CodePostalCommune)
                        .FormFieldSetValue("DtEdition", dtEd.ToShortDateString())
                        .FormFieldSetValue("Annee1", fac.Annee.Notation4Chiffres)
                        .FormFieldSetValue("Espece1", espece)
                        .FormFieldSetValue("Annee2", fac.Annee.Notation4Chiffres)
                        .FormFieldSetValue("Espece2", especeMin)
                        .FormFieldSetValue("Montant1", fac.Net.Ttc.ToCurrencyString(2))

                        ' Cleaning first leaves exactly one data row, so adding Count - 1 rows
                        ' below row 2 gives one row per item. Example: 3 articles add 2 rows,
                        ' filling rows 2, 3 and 4. With zero or one item no row is added.
                        NettoyageTableaux(e.Document)
                        If fac.Articles.Count > 1 Then
                            .TableauAjouterLignesDessous("Tableau_Articles", 2, fac.Articles.Count - 1)
                        End If
                        If fac.GroupesTva.Count > 1 Then
                            .TableauAjouterLignesDessous("Tableau_TVA", 2, fac.GroupesTva.Count - 1)
                        End If

                        Dim nbArt As Integer = 0
                        Dim fmtNbElt As String
                        ' If any article quantity has decimals, every quantity uses N2 so the
                        ' column stays uniform; otherwise all use N0.
                        If fac.Articles.NombreElementsContainsDecimales Then
                            fmtNbElt = "N2"
                        Else
                            fmtNbElt = "N0"
                        End If
                        For Each art As Article In fac.Articles
                            .TableauSetValeurCellule("Tableau_Articles", 2 + nbArt, 1, art.NombreElement.ToCustomString(fmtNbElt))
                            If String.IsNullOrEmpty(art.Observations) Then
                                .TableauSetValeurCellule("Tableau_Articles", 2 + nbArt, 2, art.TarifArticleLibelle)
                            Else
                                ' Observations, when present, go on a second line in parentheses
                                ' under the tariff label in the same cell.
                                .TableauSetValeurCellule("Tableau_Articles", 2 + nbArt, 2, ("{0}" & Environment.NewLine & "({1})").ToFormatInvariant(art.TarifArticleLibelle, art.Observations))
                            End If
                            .TableauSetValeurCellule("Tableau_Articles", 2 + nbArt, 3, art.TarifArticleMontantUnitHT.ToCurrencyString(2))
                            .TableauSetValeurCellule("Tableau_Articles", 2 + nbArt, 4, art.Net.HT.ToCurrencyString(2))
                            .TableauSetValeurCellule("Tableau_Articles", 2 + nbArt, 5, art.TarifArticleCodeTva)
                            nbArt += 1
                        Next

                        ' GroupesTva is a keyed collection, so the groups are copied into a list
                        ' and sorted with GroupeTva's own comparison. The VAT rows then print in
                        ' that order and not in the collection's enumeration order.
                        Dim listeTVA As New List(Of GroupeTva)
                        For Each kvp As KeyValuePair(Of Integer, GroupeTva) In fac.GroupesTva
                            listeTVA.Add(kvp.Value)
                        Next
                        listeTVA.Sort()

                        nbArt = 0
                        For Each gtva As GroupeTva In listeTVA
                            .TableauSetValeurCellule("Tableau_TVA", 2 + nbArt, 1, gtva.CodeTva)
                            .TableauSetValeurCellule("Tableau_TVA", 2 + nbArt, 2, gtva.TotalHT.ToCurrencyString(2))
                            .TableauSetValeurCellule("Tableau_TVA", 2 + nbArt, 3, gtva.TauxTva.ToPourcentString(2))
                            .TableauSetValeurCellule("Tableau_TVA", 2 + nbArt, 4, gtva.TotalTva.ToCurrencyString(2))
                            nbArt += 1
                        Next

                        ' Rows 1 to 3 of column 2 in the totals table take HT, VAT and TTC.
                        ' NettoyageTableaux clears that column between entities.
                        .TableauSetValeurCellule("Tableau_Total", 1, 2, fac.Net.HT.ToCurrencyString(2))
                        .TableauSetValeurCellule("Tableau_Total", 2, 2, fac.Net.Tva.ToCurrencyString(2))
                        .TableauSetValeurCellule("Tableau_Total", 3, 2, fac.Net.Ttc.ToCurrencyString(2))

                        ' A first call shows the invoice's own payment deadline. A reminder shows
                        ' the edition date plus the delay for its rank; for example, if
                        ' DonneDelaiPaiementRappel returned 15 for an edition on the 1st, the
                        ' deadline would be the 16th.
                        If rang = 0 Then
                            .FormFieldSetValue("DtLimite", fac.DateLimitePaiement.ToShortDateString())
                        Else
                            .FormFieldSetValue("DtLimite", dtEd.AddDays(Cotisation.DonneDelaiPaiementRappel(rang)).ToShortDateString())
                        End If

                        ' The numbered fields from here repeat the header values, including rank,
                        ' holding number, invoice number and amount, in a second area of the
                        ' template.
                        .FormFieldSetValue("Espece3", especeAb)
                        .FormFieldSetValue("Annee3", fac.Annee.Notation4Chiffres)
                        .FormFieldSetValue("NumFactSeul", fac.LibelleNumeroOrdre)
                        .FormFieldSetValue("Montant2", fac.Net.Ttc.ToCurrencyString(2))
                        .FormFieldSetValue("Annee4", fac.Annee.Notation4Chiffres)
                        .FormFieldSetValue("Espece4", espece)
                        .FormFieldSetValue("Rg2", rg1)
                        .FormFieldSetValue("Exp2", exp1)
                        .FormFieldSetValue("Rap2", rap1)
                        .FormFieldSetValue("Cheptel2", numTiers)
                        .FormFieldSetValue("NumFact2", fac.LibelleNumeroOrdreComplet)
                        .FormFieldSetValue("NomEleveur2", fac.Destinataire1)
                        .FormFieldSetValue("CPVille2", fac.CodePostalCommune)
                        .FormFieldSetValue("Annee5", fac.Annee.Notation4Chiffres)
                        .FormFieldSetValue("MontantTalon", fac.Net.Ttc.ToCurrencyString(2))

                        ' These are the same two models that needed the Code 128 font check above.
                        If _NumModele = NumeroModeleDocument.Modele3 Or _NumModele = NumeroModeleDocument.Modele0 Then
                            .FormFieldSetValue("CodeBarre", cot.SequenceCodeBarrePourImpression)
                        End If

                        ' Only model 0 has the extra deadline, transfer amount and number fields,
                        ' and its deadlines follow the same rank rule as DtLimite.
                        If _NumModele = NumeroModeleDocument.Modele0 Then
                            If rang = 0 Then
                                .FormFieldSetValue("DtLimite1", fac.DateLimitePaiement.ToShortDateString())
                                .FormFieldSetValue("DtLimite2", fac.DateLimitePaiement.ToShortDateString())
                            Else
                                .FormFieldSetValue("DtLimite1", dtEd.AddDays(Cotisation.DonneDelaiPaiementRappel(rang)).ToShortDateString())
                                .FormFieldSetValue("DtLimite2", dtEd.AddDays(Cotisation.DonneDelaiPaiementRappel(rang)).ToShortDateString())
                            End If
                            .FormFieldSetValue("MontantVir", fac.Net.Ttc.ToCurrencyString(2))
                            .FormFieldSetValue("Espece5", especeAb)
                            .FormFieldSetValue("Annee6", fac.Annee.Notation4Chiffres)
                            .FormFieldSetValue("NumCotis", fac.LibelleNumeroOrdre)
                        End If

                    End With

                Else
                    e.Cancel = True
                End If

            Else
                e.Cancel = True
            End If

            ' Handled is set on every path that reaches here, cancelled ones included. Only the
            ' font-failure exit skips it.
            e.Handled = True

        End Sub

        ''' <summary>
        ''' Undoes the table rows written for the previous entity so the same document can take the
        ''' next one.
        ''' </summary>
        Protected Overrides Sub OnDocumentResetWrittenData(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            MyBase.OnDocumentResetWrittenData(e)
            If e Is Nothing Then Throw New ArgumentNullException("e")
            NettoyageTableaux(e.Document)
            e.Handled = True
        End Sub

        ''' <summary>
        ''' Restores the article and VAT tables to rows 1 and 2, with row 2 emptied, and clears
        ''' column 2 of the totals table. Rows are deleted from the last one down to row 3 so that
        ''' each deletion leaves the indices still to be deleted unchanged. A table with two rows or
        ''' fewer skips its loop.
        ''' </summary>
        Private Shared Sub NettoyageTableaux(ByVal doc As WordDocument)
            With doc
                For i As Integer = .TableauNombreLignes("Tableau_Articles") To 3 Step -1
                    .TableauSupprimeLigne("Tableau_Articles", i)
                Next
                .TableauEffaceContenuLigne("Tableau_Articles", 2)
                For i As Integer = .TableauNombreLignes("Tableau_TVA") To 3 Step -1
                    .TableauSupprimeLigne("Tableau_TVA", i)
                Next
                .TableauEffaceContenuLigne("Tableau_TVA", 2)
                .TableauEffaceContenuColonne("Tableau_Total", 2)
            End With
        End Sub

#End Region

    End Class

End Namespace
