' Turns one Cotisation and its Facture into a Word fee call. OnLoadingDocuments picks the
' template. OnDocumentBeginWriteData then runs these steps in order: it checks the barcode font
' and the optional-article mode, works out the reminder rank and the printed date, and writes the
' form fields. It then rebuilds the three tables and ends with the optional-item and species
' notices. NettoyageTableaux is shared by the write and reset handlers. It brings each table back
' to one empty data row, so the write step can always grow the tables from row 2 without rows left
' from an earlier pass.
Imports Lordaren.Belterex.Core
Imports Lordaren.Belterex.Core.Lettre.Cotisation.GdsQuarelia

Imports Lordaren.Core
Imports Lordaren.Core.Editions

Imports Lordaren.Facturation.Core
Imports Lordaren.Facturation.Objets

Imports Lordaren.Interservices
Imports Lordaren.Interservices.Objets

Imports GallaTor.Common
Imports GallaTor.Extensions
Imports GallaTor.Office.Interop
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References
Imports GallaTor.UI.Core
Imports GallaTor.UI.Core.WinForm


Namespace Editions.Documents.GdsQuarelia
''' <summary>
''' Fee call with optional items for GDS Quarelia. It is filled from one Cotisation into the form
''' fields and the Articles, TVA and Total tables of the Word template.
''' </summary>
Friend NotInheritable Class Doc_AppelCotisation_GdsQuarelia_Facultatif
    Inherits LordarenWordDocument(Of Cotisation)

    Public Sub New(nombreExemplaires As Integer)
        MyBase.New(nombreExemplaires)
    End Sub

#Region " Propriétés "

    Public Overrides ReadOnly Property Description As String
        Get
            Return "Appel de cotisation (avec éléments facultatifs) - GDS Quarelia "
        End Get
    End Property

#End Region


    ''' <summary>
    ''' Points the loader at the optional-item fee call template in the Cotisation folder under
    ''' ModeleDirectory. The base handler runs first, so a null argument only throws after it.
    ''' </summary>
    Protected Overrides Sub OnLoadingDocuments(e As LoadingDocumentsInteropEventArgs)
        MyBase.OnLoadingDocuments(e)
        If e Is Nothing Then Throw New ArgumentNullException("e")

        e.ModeleFileName = Me.ModeleDirectory & "\Cotisation\COTIS_GdsQuarelia_Facture_AvecFacultatif.doc"
    End Sub

    ''' <summary>
    ''' Writes one Cotisation into the opened template. It stops early with e.Cancel set when the
    ''' Code 128 font is missing, when the fee type does not use optional articles, or when the
    ''' selection mode is unknown. e.Handled is reached only when every field and table has been
    ''' written.
    ''' </summary>
    Protected Overrides Sub OnDocumentBeginWriteData(e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
        MyBase.OnDocumentBeginWriteData(e)
        If e Is Nothing Then Throw New ArgumentNullException("e")

        Dim cotis As Cotisation, cotisationType As TypeCotisation
        Dim fact As Facture, factTiersDep As Departement, factCompta As Comptabilite
        Dim factCheptelRef As String

        cotis = e.DataEntity
        cotisationType = cotis.TypeCotisation
        fact = cotis.Facture
        factTiersDep = fact.NumeroTiers.ToDepartement
        factCompta = cotis.Comptabilite
        ' The same formatted tiers number feeds the four Cheptel fields below.
        factCheptelRef = fact.Tiers.FormattedNumeroTiers

        ' The CodeBarre field needs the Code 128 font. Without it the sub cancels the edition and
        ' exits before writing any field.
        If Not WindowsFont.CheckFont("Code 128") Then
            UserMessage.MessageCritical("Edition impossible",
                                           "L'édition de cet appel de cotisation n'est pas possible car la police 'Code 128' n'est pas installée correctement sur votre poste.")
            e.Cancel = True
            Exit Sub
        End If

        ' Si le type de cotisation n'est pas en mode Facutlatif, ces éléments sont nouveaux, donc on ne peut pas continuer
        If Not cotisationType.AvecArticleFacultatif Then
            e.Cancel = True
            Exit Sub
        End If

        ' Totals are recalculated before anything is read, so the article nets and TVA groups
        ' built further down come from the facture's current lines.
        fact.RecalculTotaux()

        Dim factDateEdition As Date
        Dim rappelRang As Byte
        ' Three cases set the rank and the printed date. When no fee call has been edited yet, the
        ' rank is 0 and the date is today. A duplicate or re-edition reuses the rank and date
        ' stored in the edition history, so the copy matches the earlier print. Any other edition
        ' is a new reminder, one rank above the last follow-up and dated today.
        If fact.EditionAppelCotisation Is Nothing Then
            factDateEdition = Date.Now
            rappelRang = 0
        Else
            If e.ModeEdition = ModeEditionDocument.Duplicata Or e.ModeEdition = ModeEditionDocument.Reedition Then
                rappelRang = e.EditHistoView.Rang
                factDateEdition = e.EditHistoView.DateHeureEdition
            Else
                factDateEdition = Date.Now
                ' CByte throws an OverflowException if the last follow-up rank is already 255.
                rappelRang = CByte(fact.EditionAppelCotisation.DernierSuivi.Rang + 1)
            End If
        End If

        Dim rappelNum As String, rappelExposant As String, rappelExponentNom As String
        ' Rank 0 leaves the three reminder fields empty. Rank 1 gets the suffix er and rank 2 or
        ' more gets ème; both get the word RAPPEL. For example, a last follow-up of rank 1 gives
        ' rank 2, printed as the number with ème and RAPPEL.
        If rappelRang = 0 Then
            rappelNum = ""
            rappelExposant = ""
            rappelExponentNom = ""
        ElseIf rappelRang = 1 Then
            rappelNum = rappelRang.ToNumberString()
            rappelExposant = "er"
            rappelExponentNom = "RAPPEL"
        Else
            rappelNum = rappelRang.ToNumberString()
            rappelExposant = "ème"
            rappelExponentNom = "RAPPEL"
        End If

        Dim factCheptelEspeceLbl As String
        ' Only the species codes BO and OC have a label. Any other code prints #ERROR# and trips
        ' the assertion in debug builds.
        Select Case cotisationType.Espece.ValRef
            Case "BO" : factCheptelEspeceLbl = "Bovins"
            Case "OC" : factCheptelEspeceLbl = "Ovins/Caprins"
            Case Else
                factCheptelEspeceLbl = "#ERROR#"
                Debug.Assert(False)
        End Select

        Dim doc As WordDocument = e.Document

        ' The template repeats several values under numbered field names (Cheptel1 to Cheptel4,
        ' NumFact1, NumFact2 and NumFactSeul, Rg1 and Rg2, and so on). A value that changes must
        ' therefore be set under each of its names.
        doc.FormFieldSetValue("Cheptel1", factCheptelRef)
        doc.FormFieldSetValue("NumFact1", fact.LibelleNumeroOrdreComplet)
        doc.FormFieldSetValue("Rg1", rappelNum)
        doc.FormFieldSetValue("Exp1", rappelExposant)
        doc.FormFieldSetValue("Rap1", rappelExponentNom)

        doc.FormFieldSetValue("NomEleveur", fact.Destinataire1)
        doc.FormFieldSetValue("Adresse", fact.AdresseSeuleFormatted.ToPrintString())
        doc.FormFieldSetValue("CPVille", fact.CodePostalCommune)
        doc.FormFieldSetValue("DtEdition", factDateEdition.ToShortDateString)
        doc.FormFieldSetValue("Annee1", fact.Annee.Notation4Chiffres)
        doc.FormFieldSetValue("Espece1", factCheptelEspeceLbl)

        ' Animal counts print with two decimals unless the fee type rounds the number of bovins.
        ' For example, 42.5 shows as 42.50 with N2, while N0 shows no decimals.
        Dim baseCalculFormatString As String = "N2"
        If cotisationType.NombreBovinsArrondi Then baseCalculFormatString = "N0"
        Dim baseCalculValue As String
        ' The basis sentence depends on the selection mode. LB cites the count on the last day of
        ' the year before cotis.Annee. SQ cites the average over that previous year. DTOC uses a
        ' fixed text about ovin and caprin breeders.
        Select Case cotis.CodeModeSelection
            Case "LB"
                baseCalculValue = ("au nombre de bovins présents dans votre cheptel au {0}, soit {1:" & baseCalculFormatString & "} bovins").ToFormat(
                                                (cotis.Annee - 1).DernierJour.ToShortDateString(), cotis.NombreBovins)
            Case "SQ"
                baseCalculValue = ("à l'effectif moyen de votre cheptel en {0}, soit {1:" & baseCalculFormatString & "} bovins").ToFormat(
                                                (cotis.Annee - 1).Notation4Chiffres, cotis.NombreBovins)
            Case "DTOC"
                baseCalculValue = "au total de reproducteurs (ovins + caprins) déclarés lors du dernier recensement annuel"
            ' Any other mode shows a message and cancels the edition. The fields written above are
            ' not cleared here.
            Case Else : UserMessage.MessageCritical("Edition impossible", "Cette édition ne gère pas le mode de sélection '{0}'.".ToFormatInvariant(cotis.CodeModeSelection))
                e.Cancel = True
                Exit Sub
        End Select
        doc.FormFieldSetValue("LibBaseCalcul", baseCalculValue)

        ' A first call prints the facture's own payment deadline. A reminder's deadline is the
        ' edition date plus the number of days Cotisation.DonneDelaiPaiementRappel returns for
        ' that rank, so a re-edition rebuilds it from the stored date.
        If rappelRang = 0 Then
            doc.FormFieldSetValue("DtLimite", fact.DateLimitePaiement.ToShortDateString)
        Else
            doc.FormFieldSetValue("DtLimite", factDateEdition.AddDays(Cotisation.DonneDelaiPaiementRappel(rappelRang)).ToShortDateString)
        End If
        doc.FormFieldSetValue("Cheptel2", factCheptelRef)
        doc.FormFieldSetValue("NumFactSeul", fact.LibelleNumeroOrdreComplet)

        ' The bank details come from the options of cotis.Comptabilite that apply at Date.Now.
        Dim compteOptions As OptionsComptabilite = factCompta.GetOptions(Date.Now)
        doc.FormFieldSetValue("Iban", compteOptions.Iban)
        doc.FormFieldSetValue("Bic", compteOptions.Bic)
        ' The warning text is written only when the campaign is 2015 and the tiers' department is
        ' 67. In every other case the field is set to an empty string, so it is always written.
        If cotis.Campagne = 2015 And factTiersDep = 67 Then
            doc.FormFieldSetValue("txtAvertissement", "ATTENTION : NOUVEAU COMPTE BANCAIRE !")
        Else
            doc.FormFieldSetValue("txtAvertissement", String.Empty)
        End If
        doc.FormFieldSetValue("Annee2", fact.Annee.Notation4Chiffres)
        doc.FormFieldSetValue("Espece2", factCheptelEspeceLbl)
        doc.FormFieldSetValue("Rg2", rappelNum)
        doc.FormFieldSetValue("Exp2", rappelExposant)
        doc.FormFieldSetValue("Rap2", rappelExponentNom)

        doc.FormFieldSetValue("Cheptel3", factCheptelRef)
        doc.FormFieldSetValue("NomEleveur1", fact.Destinataire1)
        doc.FormFieldSetValue("NumFact2", fact.LibelleNumeroOrdreComplet)
        doc.FormFieldSetValue("CPVille2", fact.CodePostal & " " & fact.Commune)
        doc.FormFieldSetValue("Cheptel4", factCheptelRef)
        ' MtCoup1 is the TTC without optional items and MtCoup2 adds the TTC of the optional items
        ' alone, both in invariant format with two decimals. For example, 120 and 30 give 120.00
        ' and 150.00.
        doc.FormFieldSetValue("MtCoup1", cotis.TotalTtcSansFacultatif.ToNumberInvariantString(2))
        doc.FormFieldSetValue("MtCoup2", (cotis.TotalTtcSansFacultatif + cotis.TotalTtcFacultatifSeul).ToNumberInvariantString(2))
        ' This is the field that needs the Code 128 font checked at the start.
        doc.FormFieldSetValue("CodeBarre", cotis.SequenceCodeBarrePourImpression)

        ' Nettoyage des tableaux
        NettoyageTableaux(e.Document)

        Dim articleList As List(Of Article)
        Dim setCodesTarifArticlesFacultatifs As HashSet(Of Integer)
        Dim facultatifList As List(Of CotisationArticle)
        Dim auMoinsUnFacultatif As Boolean
        Dim articleListObligatoire As List(Of Article)

        articleList = New List(Of Article)

        setCodesTarifArticlesFacultatifs = New HashSet(Of Integer)
        facultatifList = New List(Of CotisationArticle)
        auMoinsUnFacultatif = False
        articleListObligatoire = New List(Of Article)

        ' Collects the tarif code of each optional article of the cotisation. This set is what
        ' classes the facture's lines in the next loop.
        For Each kvpAskedTarif As KeyValuePair(Of String, CotisationArticle) In cotis.ArticlesTous
            If kvpAskedTarif.Value.Facultatif Then
                setCodesTarifArticlesFacultatifs.Add(kvpAskedTarif.Value.CodeTarifArticle)
                facultatifList.Add(kvpAskedTarif.Value)
            End If
        Next

        ' Identification du(des)premier(s) article(s) obligatoire.s.
        For Each art As Article In fact.Articles
            ' A facture line counts as optional when its tarif code is in that set, and one such
            ' line is enough to print the optional-item notice later. Every line, optional or not,
            ' is still added to articleList in facture order.
            If Not setCodesTarifArticlesFacultatifs.Contains(art.CodeTarifArticle) Then
                articleListObligatoire.Add(art)
            Else
                auMoinsUnFacultatif = True
            End If

            articleList.Add(art)
        Next

        ' recopie des informations dans les tableaux
        If articleList.Count > 1 Then doc.TableauAjouterLignesDessous("Tableau_Articles", 2, articleList.Count - 1)
        ' The template has a single data row at row 2, and n - 1 rows have just been inserted
        ' below it for n articles. Article i, counting from 0, therefore goes to row 2 + i, so
        ' three articles fill rows 2, 3 and 4.
        Dim artPresentations As Integer = 0
        ' If any quantity on the facture has decimals, every quantity in the column is shown with
        ' two decimals.
        Dim nbElementFormatString As String = If(fact.Articles.NombreElementsContainsDecimales, "N2", "N0")
        For Each art As Article In articleList
            doc.TableauSetValeurCellule("Tableau_Articles", 2 + artPresentations, 1, art.NombreElement.ToCustomString(nbElementFormatString))

            ' A non-empty observation goes on a second line, in parentheses, under the tarif
            ' label.
            If String.IsNullOrEmpty(art.Observations) Then
                doc.TableauSetValeurCellule("Tableau_Articles", 2 + artPresentations, 2, art.TarifArticleLibelle)
            Else
                doc.TableauSetValeurCellule("Tableau_Articles", 2 + artPresentations, 2, ("{0}" & vbLf & "({1})").ToFormatInvariant(art.TarifArticleLibelle, art.Observations))
            End If

            doc.TableauSetValeurCellule("Tableau_Articles", 2 + artPresentations, 3, art.TarifArticleMontantUnitHT.ToCurrencyString(2))
            doc.TableauSetValeurCellule("Tableau_Articles", 2 + artPresentations, 4, art.Net.HT.ToCurrencyString(2))
            doc.TableauSetValeurCellule("Tableau_Articles", 2 + artPresentations, 5, art.TarifArticleCodeTva)
            artPresentations += 1
        Next

        ' Articles are grouped by TVA code through GroupeTvaDictionary. The groups are then copied
        ' into a list and sorted by GroupeTva's own ordering, which sets the order of the TVA
        ' rows.
        Dim groupesTva As New GroupeTvaDictionary
        For Each art As Article In articleList
            groupesTva.AddArticle(art)
        Next
        Dim groupesTvaListe As New List(Of GroupeTva)
        For Each kvpGroupeTva As KeyValuePair(Of Integer, GroupeTva) In groupesTva
            groupesTvaListe.Add(kvpGroupeTva.Value)
        Next
        groupesTvaListe.Sort()

        ' TVA rows follow the same layout as the articles: the first group goes in row 2, and
        ' extra rows are inserted below it when the facture has more than one TVA group.
        If fact.GroupesTva.Count > 1 Then doc.TableauAjouterLignesDessous("Tableau_TVA", 2, groupesTvaListe.Count - 1)
        Dim tvaPresentations As Integer = 0
        For Each gtva As GroupeTva In groupesTvaListe
            doc.TableauSetValeurCellule("Tableau_TVA", 2 + tvaPresentations, 1, gtva.CodeTva)
            doc.TableauSetValeurCellule("Tableau_TVA", 2 + tvaPresentations, 2, gtva.TotalHT.ToCurrencyString(2))
            doc.TableauSetValeurCellule("Tableau_TVA", 2 + tvaPresentations, 3, gtva.TauxTva.ToPourcentString(2))
            doc.TableauSetValeurCellule("Tableau_TVA", 2 + tvaPresentations, 4, gtva.TotalTva.ToCurrencyString(2))
            tvaPresentations += 1
        Next

        ' Only column 2 of the Total table is written, with HT, TVA and TTC of the cotisation in
        ' rows 1 to 3. Column 2 is also the only column NettoyageTableaux clears there.
        doc.TableauSetValeurCellule("Tableau_Total", 1, 2, cotis.TotalHT.ToCurrencyString(2))
        doc.TableauSetValeurCellule("Tableau_Total", 2, 2, cotis.TotalTva.ToCurrencyString(2))
        doc.TableauSetValeurCellule("Tableau_Total", 3, 2, cotis.TotalTtc.ToCurrencyString(2))

        ' The notice about paying without the optional items prints only when a facture line
        ' matched an optional tarif code. Otherwise both parts are set to empty strings.
        If Not auMoinsUnFacultatif Then
            doc.FormFieldSetValue("InfoFacultatif1", String.Empty)
            doc.FormFieldSetValue("InfoFacultatif2", String.Empty)
        Else
            doc.FormFieldSetValue("InfoFacultatif1", "Si vous ne souhaitez pas règler la cotisation syndicale, le montant de cotisation à règler est de ")
            doc.FormFieldSetValue("InfoFacultatif2", cotis.TotalTtcSansFacultatif.ToCurrencyString(2) & ".")
        End If

        Dim MessageARajouter As String = String.Empty
        Dim MessageARajouter2 As String = String.Empty
        ' The species paragraphs depend on cotis.CodeEspece. OC fills both InfoGDS fields, BO
        ' fills only the first, and any other code leaves both empty.
        If cotis.CodeEspece = "OC" Then
            MessageARajouter &= "Le G.D.S représente les intérêts collectifs des éleveurs auprès de l’Administration vétérinaire. " &
                    "La cotisation permet de vous tenir informé des règles sanitaires et vous assure la gratuité des analyses de dépistage des maladies règlementées. "
            MessageARajouter2 &= "Par mon adhésion, j’accepte que les laboratoires vétérinaires transmettent mes résultats d’analyses au G.D.S. " &
                    "Le G.D.S s’engage à respecter la confidentialité des résultats. "
        End If
        If cotis.CodeEspece = "BO" Then
            MessageARajouter &= "Par mon adhésion, j’accepte que le laboratoire L2A ainsi que les laboratoires laitiers" &
                                   " me transmettent mes résultats par mail et transmettent mes résultats d’analyses au G.D.S. " &
                                   "Le G.D.S s’engage à respecter la confidentialité des résultats. "
        End If
        doc.FormFieldSetValue("InfoGDS1", MessageARajouter)
        doc.FormFieldSetValue("InfoGDS2", MessageARajouter2)

        e.Handled = True
    End Sub

    ''' <summary>
    ''' Clears the three tables back to their single empty data row. Form fields are left as they
    ''' are, since each completed write sets every one of them again.
    ''' </summary>
    Protected Overrides Sub OnDocumentResetWrittenData(e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
        MyBase.OnDocumentResetWrittenData(e)
        If e Is Nothing Then Throw New ArgumentNullException("e")

        NettoyageTableaux(e.Document)
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Deletes rows from the last one down to row 3, working backwards so the row numbers still to
    ''' be deleted stay valid, and then empties row 2. For example, a table with 5 rows loses rows
    ''' 5, 4 and 3 and keeps rows 1 and 2. With 2 rows or fewer the loop does not run. Tableau_Total
    ''' only has its column 2 emptied, with no rows removed.
    ''' </summary>
    Private Shared Sub NettoyageTableaux(doc As WordDocument)
        With doc
            For row As Integer = .TableauNombreLignes("Tableau_Articles") To 3 Step -1
                .TableauSupprimeLigne("Tableau_Articles", row)
            Next
            .TableauEffaceContenuLigne("Tableau_Articles", 2)

            For row As Integer = .TableauNombreLignes("Tableau_TVA") To 3 Step -1
                .TableauSupprimeLigne("Tableau_TVA", row)
            Next
            .TableauEffaceContenuLigne("Tableau_TVA", 2)

            .TableauEffaceContenuColonne("Tableau_Total", 2)
        End With
    End Sub

End Class
End Namespace
