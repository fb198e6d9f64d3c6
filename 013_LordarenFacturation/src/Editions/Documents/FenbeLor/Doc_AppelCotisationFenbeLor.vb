' Fills a Word "appel de cotisation" template for one Cotisation, an invoice that can also serve
' as a numbered payment reminder. The constructor stores the campaign year and a template number.
' The year limits the description and template choice to 2013–2015. OnLoadingDocuments picks the
' template file from the template number. OnDocumentBeginWriteData checks the invoice type, the
' template/department pairing and the barcode font, then works out the reminder rank and edition
' date, gathers the selected articles into VAT groups and writes form fields and the three tables.
' Both the write and reset handlers call the base handler first and then NettoyageTableaux, so
' each document starts from a table holding a header and one empty data row.
Option Explicit On
Option Strict On
Option Infer Off

Imports GallaTor.Extensions
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References
Imports GallaTor.Common.WindowsFont
Imports GallaTor.UI.Core.UserMessage
Imports GallaTor.Office.Extensions
Imports Lordaren.Facturation.Objets
Imports GallaTor.Office.Interop
Imports Lordaren.Facturation.Editions.Templates

Namespace Editions.Documents.FenbeLor

    ''' <summary>
    ''' Multi-department Word document typed on Cotisation; the number of copies goes to the base
    ''' class, and everything specific to this call is driven by the two fields below.
    ''' </summary>
    Friend NotInheritable Class Doc_AppelCotisationFenbeLor
        Inherits Lordaren.Core.Editions.BaseMultiDepartementWordDocument(Of Cotisation)

        ''' <summary>
        ''' Campaign year compared against 2013, 2014 and 2015 in Description and
        ''' OnLoadingDocuments; any other year gives an error description and leaves the template
        ''' name as the base class set it.
        ''' </summary>
        Private ReadOnly _Annee As Annee
        ''' <summary>
        ''' Template number that decides the template file, whether the regional department check
        ''' applies, whether the "Code 128" font is required and the barcode printed, and whether
        ''' the kept-stub fields are filled.
        ''' </summary>
        Private ReadOnly _NumModele As NumeroModeleDocument

#Region " Constructeurs et initialisation "

        ''' <summary>Initialise une nouvelle instance de l'objet «Doc_AppelCotisationFenbeLor»</summary>
        ''' <param name="annee">Année « campagne » concernée</param>
        Public Sub New(nombreExemplaires As Integer, annee As Annee)
            ' Without a template number the Defaut value is used, which means the barcode, the
            ' font check and the kept-stub fields all apply.
            MyClass.New(nombreExemplaires, annee, NumeroModeleDocument.Defaut)
        End Sub

        ''' <summary>Initialise une nouvelle instance de l'objet «Doc_AppelCotisationFenbeLor»</summary>
        ''' <param name="annee">Année « campagne » concernée</param>
        ''' <remarks>2013-03-04 : Prise en compte du paramètre «NumModele»</remarks>
        Public Sub New(nombreExemplaires As Integer, annee As Annee, numModele As NumeroModeleDocument)

            ' The base constructor runs before the year is validated, so a null year throws only
            ' after the base part has been built.
            MyBase.New(nombreExemplaires)

            If (annee Is Nothing) Then Throw New ArgumentNullException("annee")
            _Annee = annee
            ' The template number is stored as given; values other than Defaut, Modele1, Modele2
            ' and Modele3 fall into the generic branches of the handlers.
            _NumModele = numModele

        End Sub

#End Region

#Region " Méthodes Publiques"

        ''' <summary>Obtient la description affichable (à l'utilisateur) du document de l'instance courante.</summary>
        Public Overrides ReadOnly Property Description() As String
            Get
                Select Case _Annee
                    Case 2013, 2014, 2015
                        ' Formats the year into {0} with the invariant culture, e.g. "... - Année
                        ' 2014".
                        Return "Appel Cotisation Elevage Quarelia - Année {0}".ToFormatInvariant(_Annee)
                    Case Else
                        ' Any year outside 2013–2015 returns this marker, matching the years for
                        ' which OnLoadingDocuments sets no template.
                        Return "!! ERROR !!"
                End Select
            End Get
        End Property

#End Region

#Region " Méthodes Protégées "

        ''' <summary>Modification du nom du modèle de document à utiliser suivant l'année traitée.</summary>
        ''' <remarks>2013-03-04 : Prise en compte de la valeur de 'NumModele'.</remarks>
        Protected Overrides Sub OnLoadingDocuments(e As LoadingDocumentsInteropEventArgs)

            If (e Is Nothing) Then Throw New ArgumentNullException("e")

            ' The base handler runs first so that, for unsupported years, its template name stays
            ' in place; only 2013–2015 overwrite it.
            MyBase.OnLoadingDocuments(e)

            If _Annee = 2013 Or _Annee = 2014 Or _Annee = 2015 Then
                ' Modele3 selects the invoice-only template; every other value, Defaut included,
                ' selects the invoice with payment terms, both under the Cotisation subfolder of
                ' the base template directory.
                e.ModeleFileName = If(_NumModele = NumeroModeleDocument.Modele3,
                                      MyBase.ModeleDirectory & "\Cotisation\COTIS_CARAE_Facture.doc",
                                      MyBase.ModeleDirectory & "\Cotisation\COTIS_CARAE_Facture et Modalités de paiement.doc")
            End If

        End Sub

        ''' <summary>Début de l'ajout des données variables au document de l'instance courante</summary>
        ''' <remarks>2013-03-04 : Prise en compte de la valeur de 'NumModele'.</remarks>
        Protected Overrides Sub OnDocumentBeginWriteData(e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))

            If (e Is Nothing) Then Throw New ArgumentNullException("e")

            ' Appel de la méthode de la classe mère
            MyBase.OnDocumentBeginWriteData(e)

            ' Reads the invoice, cotisation, its type and the formatted holder number once,
            ' because several are written twice (main part and stub).
            Dim facture As Facture = e.DataEntity.Facture
            Dim cotis As Cotisation = e.DataEntity
            Dim typeCotis As TypeCotisation = cotis.TypeCotisation
            Dim cotisationNumeroTiers As String = facture.Tiers.FormattedNumeroTiers

            ' Only invoices of type "F" are written; any other type goes straight to the
            ' Annulation label and the document is cancelled.
            Select Case facture.TypeFacture
                Case "F"

                    ' Prise en compte du réglement des talons en région
                    If _NumModele <> NumeroModeleDocument.Defaut And Not (_NumModele = NumeroModeleDocument.Modele3) Then
                        If (cotis.NumeroTiers.ToDepartement = Departement.DalteRio) Then
                            If (_NumModele <> NumeroModeleDocument.Modele1) Then
                                GoTo Annulation
                            End If
                        ElseIf (_NumModele <> NumeroModeleDocument.Modele2) Then
                            GoTo Annulation
                        End If
                    End If

                    ' Pas de code à barre : Pas de réleve infalisable
                    If (Not CheckFont("Code 128")) And (_NumModele = NumeroModeleDocument.Modele3 Or _NumModele = NumeroModeleDocument.Defaut) Then
                        Call MessageCritical("Edition impossible", "L'édition de cet appel de cotisation n'est pas possible car la police 'Code 128' n'est pas installée correctement sur votre poste.")
                        ' Without it the edition is cancelled.
                        e.Cancel = True
                        Exit Sub
                    End If

                    Dim numOrdreRappel As Byte
                    Dim dateHeureEdition As DateTime
                    ' Totals are refreshed before facture.Net is read for the MontantVir field;
                    ' the other amounts come from the article sum built below.
                    facture.RecalculTotaux()

                    ' La facture n'a pas été éditée
                    If facture.EditionAppelCotisation Is Nothing Then

                        ' An invoice never edited as a call is the original call: rank 0 and the
                        ' current date.
                        dateHeureEdition = Date.Now
                        numOrdreRappel = 0

                    ElseIf e.ModeEdition = ModeEditionDocument.ReEditerPrecEditionHisto Or e.ModeEdition = ModeEditionDocument.ReEditerEditionHisto Then

                        ' Re-editing a history entry reuses its stored rank and date, so the
                        ' reprint shows the same reminder number, date and due date as the first
                        ' print.
                        numOrdreRappel = e.EditHistoView.Rang
                        dateHeureEdition = e.EditHistoView.DateHeureEdition

                    Else

                        dateHeureEdition = Date.Now
                        ' Any other edition is a new reminder one rank above the last follow-up;
                        ' CByte raises OverflowException if that rank exceeds 255.
                        numOrdreRappel = CByte(facture.EditionAppelCotisation.DernierSuivi.Rang + 1)

                    End If

                    ' Rappel / Mode de libellé
                    Dim rappelNum, rappelSuffixe, rappelLibelle As String
                    ' Rank 0 leaves the three reminder fields blank; rank 1 gives "1", "er",
                    ' "RAPPEL"; rank 3 gives "3", "ème", "RAPPEL".
                    If numOrdreRappel = 0 Then
                        rappelNum = String.Empty
                        rappelSuffixe = String.Empty
                        rappelLibelle = String.Empty
                    ElseIf numOrdreRappel = 1 Then
                        rappelNum = numOrdreRappel.ToNumberString
                        rappelSuffixe = "er"
                        rappelLibelle = "RAPPEL"
                    Else
                        rappelNum = numOrdreRappel.ToNumberString
                        rappelSuffixe = "ème"
                        rappelLibelle = "RAPPEL"
                    End If

                    Dim typeCotisLibelleCourt As String
                    Dim typeCotisLibelleLong As String
                    Dim typeCotisLibelleTableau As String ' 2013-02-07
                    ' The species code selects three labels for different fields; the FOIP
                    ' sub-type changes only the short label, e.g. "Bovins (Forfait)". Unknown
                    ' codes print "#ERROR#" rather than stopping the edition.
                    Select Case typeCotis.Espece.ValRef
                        Case "BO"
                            typeCotisLibelleCourt = "Bovins"
                            typeCotisLibelleLong = "bovine"
                            typeCotisLibelleTableau = "Bovine"
                            If typeCotis.CodeSousTypeCotisation = "FOIP" Then
                                typeCotisLibelleCourt = typeCotisLibelleCourt & " (Forfait)"
                            End If
                        Case "OC"
                            typeCotisLibelleCourt = "Ovins / Caprins"
                            typeCotisLibelleLong = "ovine / caprine"
                            typeCotisLibelleTableau = "Ovi./Cap." ' 2013-02-07 : Modif par rapport à 2012
                        Case Else
                            typeCotisLibelleCourt = "#ERROR#"
                            typeCotisLibelleLong = "#ERROR#"
                            typeCotisLibelleTableau = "#ERROR#" ' 2013-02-07
                    End Select

                    ' 2011-02-11 : Anticipation de la fin de l'exclusivité ATM en Quarelia
                    Dim grpsTvasCotis As New GroupeTvaDictionary
                    ' The list keeps article order for the article table, while the VAT groups
                    ' feed the VAT table and the per-line VAT code lookup.
                    Dim listeArticlesCotis As New List(Of CotisationArticle)

                    ' Ajout des articles «classiques» dans la collection et dans la liste
                    For Each artCotis As CotisationArticle In cotis.ArticlesTous.Values
                        ' Only selected articles are printed, grouped and counted in the totals.
                        If (artCotis.Selectionne) Then
                            listeArticlesCotis.Add(artCotis)
                            grpsTvasCotis.AddArticle(artCotis)
                        End If
                    Next

                    ' 2011-02-11 : Anticipation de la fin de l'exclusivité ATM en Quarelia
                    If cotis.HasCvoRetiree AndAlso (dateHeureEdition < cotis.DateCvoRetiree) Then
                        ' 2012-03-16 : Traitement uniquement si CVO retiré (les tiers n'ayant pas de date de fin de BSPS programmée ne seront pas pris en compte)
                        For Each artCotis As CotisationArticle In cotis.CotisationTransfertAtm.ArticlesTous.Values
                            ' Articles of the transfer cotisation are added only when the
                            ' cotisation has a withdrawn CVO and the edition date is earlier than
                            ' the withdrawal date; an edition on or after that date leaves them
                            ' out.
                            If (artCotis.Selectionne) Then
                                listeArticlesCotis.Add(artCotis)
                                grpsTvasCotis.AddArticle(artCotis)
                            End If
                        Next
                    End If

                    ' Collecte du montant total de la facture
                    Dim montantFact As New Montant
                    ' The printed total is the sum of the Net amounts of the listed articles, so
                    ' it includes any transfer articles added above.
                    For Each art As CotisationArticle In listeArticlesCotis
                        montantFact.Add(art.Net)
                    Next

                    With e.Document

                        ' Reminder, holder and invoice-number fields of the main part; the same
                        ' values are repeated on the stub further down.
                        .FormFieldSetValue("R1", rappelNum)
                        .FormFieldSetValue("Ex1", rappelSuffixe)
                        .FormFieldSetValue("Ra1", rappelLibelle)
                        .FormFieldSetValue("Cheptel1", cotisationNumeroTiers)
                        .FormFieldSetValue("NumFact1", facture.LibelleNumeroOrdreComplet)

                        ' Mention ATM : Traitement uniquement si concernée (avec soit lignes ATM ou CVO retirée)
                        Dim ligneAtm As Boolean = False
                        ' The mention block is filled if any listed article carries a CVO;
                        ' otherwise its four fields are set to empty so the template shows no
                        ' leftover text.
                        For Each art As CotisationArticle In listeArticlesCotis
                            If art.HasCvo Then
                                ligneAtm = True
                                Exit For
                            End If
                        Next

                        If ligneAtm Then
                            .FormFieldSetValue("MentionATM_Titre", "CVO EQUARISSAGE ATM {0} :".ToFormatInvariant(cotis.Annee.Notation4Chiffres))
                            .FormFieldSetValue("MentionATM_1", "Facturé au nom et pour le compte de l’ATM Ruminants, sise Tour Mattei – 207 Rue de Bercy – 75012 PARIS.")
                            .FormFieldSetValue("MentionATM_2", "N° TVA ATM Ruminants : FR41798936274.")
                            .FormFieldSetValue("MentionATM_3", "Option pour les débits autorisant les éleveurs à déduire la TVA.")
                        Else
                            .FormFieldSetValue("MentionATM_Titre", String.Empty)
                            .FormFieldSetValue("MentionATM_1", String.Empty)
                            .FormFieldSetValue("MentionATM_2", String.Empty)
                            .FormFieldSetValue("MentionATM_3", String.Empty)
                        End If

                        .FormFieldSetValue("NomEleveur1", facture.Destinataire1)
                        .FormFieldSetValue("Adresse", facture.AdresseSeuleFormatted.ToPrintString)
                        .FormFieldSetValue("CPVille1", facture.CodePostalCommune)
                        .FormFieldSetValue("DtEdition", dateHeureEdition.ToShortDateString)
                        .FormFieldSetValue("Annee1", facture.Annee.Notation4Chiffres)
                        .FormFieldSetValue("Espece1", typeCotisLibelleCourt)
                        .FormFieldSetValue("Annee2", facture.Annee.Notation4Chiffres)
                        .FormFieldSetValue("Espece2", typeCotisLibelleLong)
                        ' Amount in the main body; the same TTC total is written again in the
                        ' totals table and on the stub.
                        .FormFieldSetValue("Montant1", montantFact.Ttc.ToCurrencyString)

                        ' Nettoyage des tableaux
                        NettoyageTableaux(e.Document)

                        ' Ajout si besoin de lignes dans les tableaux (Sous-total compris, mais pas le header)
                        If (listeArticlesCotis.Count > 1) Then e.Document.TableauAjouterLignesDessous("Tableau_Articles", 2, listeArticlesCotis.Count - 1) 'On ajoute sur la base de l'avant dernière ligne

                        ' 2011-02-11 :Anticipation fin exclusivité ATM en région Quarelia
                        If (grpsTvasCotis.Count > 1) Then e.Document.TableauAjouterLignesDessous("Tableau_TVA", 2, grpsTvasCotis.Count - 1) ' On ajoute sur la base de l'avant dernière ligne

                        ' Ajout des lignes (Articles / Sous-Totaux)
                        Dim nbLignes As Integer = 0
                        ' Element counts use two decimals if the invoice's articles contain any
                        ' decimal count, otherwise none, so every line of one document uses the
                        ' same format.
                        Dim formatNombreElement As String = If(facture.Articles.NombreElementsContainsDecimales, "N2", "N0") ' 2016-04-29
                        For Each art As CotisationArticle In listeArticlesCotis

                            ' Row 1 is the header and cleaning leaves row 2 as the only data row,
                            ' to which Count-1 rows were added; three articles therefore fill rows
                            ' 2, 3 and 4. With no article, row 2 stays empty.
                            e.Document.TableauSetValeurCellule("Tableau_Articles", 2 + nbLignes, 1, art.NombreElement.ToCustomString(formatNombreElement))
                            If String.IsNullOrEmpty(art.Observations) Then
                                e.Document.TableauSetValeurCellule("Tableau_Articles", 2 + nbLignes, 2, art.TarifArticleLibelle)
                            Else
                                ' Observations, when present, go on a second line in parentheses
                                ' below the tariff label in the same cell.
                                e.Document.TableauSetValeurCellule("Tableau_Articles", 2 + nbLignes, 2, ("{0}" & Environment.NewLine & "({1})").ToFormatInvariant(art.TarifArticleLibelle, art.Observations))
                            End If

                            e.Document.TableauSetValeurCellule("Tableau_Articles", 2 + nbLignes, 3, art.TarifArticleMontantUnitHT.ToCurrencyString)
                            e.Document.TableauSetValeurCellule("Tableau_Articles", 2 + nbLignes, 4, art.Net.HT.ToCurrencyString)

                            ' The VAT code is looked up in the groups by the article's VAT sector
                            ' id; every listed article was added to the groups, so the lookup
                            ' finds its group.
                            e.Document.TableauSetValeurCellule("Tableau_Articles", 2 + nbLignes, 5, grpsTvasCotis(art.TarifArticleCodeIdSecteurTva).CodeTva)

                            nbLignes += 1

                        Next

                        ' Ajout des totaux TVA
                        ' 2012-02-01 : Tri ascendant
                        Dim grpsTvas As New List(Of GroupeTva)
                        ' Groups are copied into a list so they can be sorted with GroupeTva's own
                        ' comparison before being written in ascending order.
                        For Each grpTva As KeyValuePair(Of Integer, GroupeTva) In grpsTvasCotis
                            grpsTvas.Add(grpTva.Value)
                        Next
                        grpsTvas.Sort()
                        nbLignes = 0
                        For Each grpTva As GroupeTva In grpsTvas
                            .TableauSetValeurCellule("Tableau_TVA", 2 + nbLignes, 1, grpTva.CodeTva)
                            .TableauSetValeurCellule("Tableau_TVA", 2 + nbLignes, 2, grpTva.TotalHT.ToCurrencyString)
                            .TableauSetValeurCellule("Tableau_TVA", 2 + nbLignes, 3, grpTva.TauxTva.ToPourcentString)
                            .TableauSetValeurCellule("Tableau_TVA", 2 + nbLignes, 4, grpTva.TotalTva.ToCurrencyString)
                            nbLignes += 1
                        Next

                        ' Ajout des totaux
                        .TableauSetValeurCellule("Tableau_Total", 1, 2, montantFact.HT.ToCurrencyString)
                        ' The totals table has fixed rows: HT in row 1, VAT in row 2 and TTC in
                        ' row 3, all in column 2, the only column cleared by NettoyageTableaux.
                        .TableauSetValeurCellule("Tableau_Total", 2, 2, montantFact.Tva.ToCurrencyString)
                        .TableauSetValeurCellule("Tableau_Total", 3, 2, montantFact.Ttc.ToCurrencyString)

                        ' Modalité de paiement
                        If (numOrdreRappel = 0) Then
                            ' The original call uses the invoice's due date; a reminder uses the
                            ' edition date plus the delay that DonneDelaiPaiementRappel returns
                            ' for its rank, e.g. a delay of 15 days from an edition on the 1st
                            ' gives the 16th.
                            .FormFieldSetValue("DtLimite", facture.DateLimitePaiement.ToShortDateString)
                        Else
                            .FormFieldSetValue("DtLimite", dateHeureEdition.AddDays(Cotisation.DonneDelaiPaiementRappel(numOrdreRappel)).ToShortDateString)
                        End If

                        ' Stub fields: most repeat main-part values, but the species uses the
                        ' table label rather than the short one.
                        .FormFieldSetValue("Espece3", typeCotisLibelleTableau)
                        .FormFieldSetValue("Annee3", facture.Annee.Notation4Chiffres)
                        .FormFieldSetValue("NumFactSeul", facture.LibelleNumeroOrdre)
                        .FormFieldSetValue("Montant2", montantFact.Ttc.ToCurrencyString)
                        .FormFieldSetValue("Annee4", facture.Annee.Notation4Chiffres)
                        .FormFieldSetValue("Espece4", typeCotisLibelleCourt)
                        .FormFieldSetValue("Rg2", rappelNum)
                        .FormFieldSetValue("Exp2", rappelSuffixe)
                        .FormFieldSetValue("Rap2", rappelLibelle)
                        .FormFieldSetValue("Cheptel2", cotisationNumeroTiers)
                        .FormFieldSetValue("NumFact2", facture.LibelleNumeroOrdreComplet)
                        .FormFieldSetValue("NomEleveur2", facture.Destinataire1)
                        .FormFieldSetValue("CPVille2", facture.CodePostalCommune)
                        .FormFieldSetValue("Annee5", facture.Annee.Notation4Chiffres)
                        .FormFieldSetValue("MontantTalon", montantFact.Ttc.ToCurrencyString)

                        If _NumModele = NumeroModeleDocument.Modele3 Or _NumModele = NumeroModeleDocument.Defaut Then
                            ' Barcode written only for the two template numbers that passed the
                            ' font check above.
                            .FormFieldSetValue("CodeBarre", cotis.SequenceCodeBarrePourImpression)
                        End If

                        ' Talon à conserver mais sans modalités de règlement
                        If _NumModele = NumeroModeleDocument.Defaut Then
                            ' Modalité de paiement : Talon à conserver
                            If (numOrdreRappel = 0) Then
                                ' Kept-stub due dates follow the same rank rule as DtLimite.
                                .FormFieldSetValue("DtLimite1", facture.DateLimitePaiement.ToShortDateString)
                                .FormFieldSetValue("DtLimite2", facture.DateLimitePaiement.ToShortDateString)
                            Else
                                .FormFieldSetValue("DtLimite1", dateHeureEdition.AddDays(Cotisation.DonneDelaiPaiementRappel(numOrdreRappel)).ToShortDateString)
                                .FormFieldSetValue("DtLimite2", dateHeureEdition.AddDays(Cotisation.DonneDelaiPaiementRappel(numOrdreRappel)).ToShortDateString)
                            End If

                            ' The transfer amount comes from the invoice's Net total refreshed by
                            ' RecalculTotaux, not from the listed-article sum used for the other
                            ' amounts.
                            .FormFieldSetValue("MontantVir", facture.Net.Ttc.ToCurrencyString)
                            .FormFieldSetValue("Espece5", typeCotisLibelleTableau)
                            .FormFieldSetValue("Annee6", facture.Annee.Notation4Chiffres)
                            .FormFieldSetValue("NumCotis", facture.LibelleNumeroOrdre)
                        End If

                    End With

                Case Else
' Reached both by a non-"F" invoice type and by the GoTo from the department check; in both cases
' nothing has been written to the document.
Annulation:
                    ' After cancelling, execution falls through to e.Handled = True like the
                    ' normal path.
                    e.Cancel = True

            End Select

            ' Marks the event handled on every path except the font failure, which leaves the sub
            ' early.
            e.Handled = True

        End Sub

        ''' <summary>Début du reset / effacement des données variables ajoutées sur le modèle / document</summary>
        Protected Overrides Sub OnDocumentResetWrittenData(e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))

            ' Vérifie la valeur du paramètre
            If (e Is Nothing) Then Throw New ArgumentNullException("e")

            ' The base reset runs first, then the tables are shrunk back so the next write can add
            ' rows from a known starting layout.
            MyBase.OnDocumentResetWrittenData(e)

            ' Nettoyage des tableaux
            NettoyageTableaux(e.Document)

            ' Fin
            e.Handled = True

        End Sub

        ''' <summary>
        ''' Shrinks the article and VAT tables back to their header plus one empty data row and
        ''' clears the amounts column of the totals table. Rows are deleted from the last one down
        ''' to row 3 so the remaining indices stay valid; a five-row table loses rows 5, 4 and 3,
        ''' and a table of two rows or fewer loses none.
        ''' </summary>
        Private Shared Sub NettoyageTableaux(doc As WordDocument)
            With doc

                ' Nettoyage du tableau (Effacement des lignes ajoutées sf le sous-total)
                For i As Integer = .TableauNombreLignes("Tableau_Articles") To 3 Step -1
                    ' Deletes each added article row from the bottom up.
                    .TableauSupprimeLigne("Tableau_Articles", i)
                Next i
                ' Row 2 is kept as the base under which new rows are added, so only its contents
                ' are erased.
                .TableauEffaceContenuLigne("Tableau_Articles", 2)

                ' 2011-02-11 : Anticipation fin exclusivité ATM en région Quarelia
                For i As Integer = .TableauNombreLignes("Tableau_TVA") To 3 Step -1
                    ' Same bottom-up deletion for the VAT table, whose rows are also added beneath
                    ' row 2.
                    .TableauSupprimeLigne("Tableau_TVA", i)
                Next i
                ' Clears the single kept VAT row so that an empty group list leaves no stale
                ' values.
                .TableauEffaceContenuLigne("Tableau_TVA", 2)

                ' Only column 2 of the totals table is cleared; column 1 keeps the row labels of
                ' the template.
                .TableauEffaceContenuColonne("Tableau_Total", 2)

            End With

        End Sub

#End Region

    End Class

End Namespace
