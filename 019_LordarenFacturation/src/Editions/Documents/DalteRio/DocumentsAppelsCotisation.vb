Imports GallaTor.Objets.Editions
Imports GallaTor.Office.Interop
Imports GallaTor.UI.Core
Imports GallaTor.Extensions
Imports Lordaren.Facturation.Objets
Imports Lordaren.InterServices.Objets
Imports Lordaren.Core.Editions

Namespace Editions.Documents.DalteRio

    ''' <summary>
    ''' Document d'appel de cotisation GDS 67.
    ''' </summary>
    Friend NotInheritable Class Doc_AppelCotisation_GDS
        Inherits LordarenWordDocument(Of Cotisation)

#Region "Constructeurs"

        ''' <summary>
        ''' Fills the fee call or reminder template for fee types without an optional article.
        ''' </summary>
        Public Sub New(nombreExemplaires As Integer)
            MyBase.New(nombreExemplaires)
        End Sub

#End Region 'Constructeurs

#Region "Propriétés"

        Public Overrides ReadOnly Property Description As String
            Get
                Return "Appel de cotisation - GDS 67"
            End Get
        End Property

#End Region 'Propriétés

#Region "Evènements"

        Protected Overrides Sub OnLoadingDocuments(e As LoadingDocumentsInteropEventArgs)
            If e Is Nothing Then Throw New ArgumentNullException(NameOf(e))

            MyBase.OnLoadingDocuments(e)

            ' Set after the base call so this template path is the one used.
            e.ModeleFileName = $"{MyBase.ModeleDirectory}\Cotisation\COTIS_GDS_Facture.doc"
        End Sub


        Protected Overrides Sub OnDocumentBeginWriteData(e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            If e Is Nothing Then Throw New ArgumentNullException(NameOf(e))

            MyBase.OnDocumentBeginWriteData(e)

            Dim dteEdition As DateTime
            ' Edité le

            Dim ac As Cotisation = CType(e.DataEntity, Cotisation)
            Dim cotis As TypeCotisation = ac.TypeCotisation
            Dim f As Facture = ac.Facture

            Dim libelleTiers As String = f.Tiers.FormattedNumeroTiers

            ' Checked before anything is written; on failure the edition is cancelled.
            If (Not GallaTor.Common.WindowsFont.CheckFont("Code 128")) Then
                UserMessage.MessageCritical("Edition impossible", "L'édition de cet appel de cotisation n'est pas possible car la police 'Code 128' n'est pas installée correctement sur votre poste.")
                e.Cancel = True
                Return
            End If

            ' This class and Doc_AppelCotisation_GDS_Facultatif split fee types between them: each
            ' cancels when the other one applies, yet still marks the event handled.
            If (cotis.AvecArticleFacultatif) Then
                e.Cancel = True

            Else
                ' On recalcule les totaux de la facture, car si cette fonctionnalié arrête de fonctionner, c'est que les données ont été corrompues ! Et si c'est le cas, que le montant soit correct sur base de données !
                f.RecalculTotaux()

                ' Le numéro du rappel de cotisation (0 = non rappelé, 1e rappel => 1, etc...).
                ' Par défaut, c'est 0 (donc non rappelé, c'est à dire un appel de cotisation initial).
                Dim rappelNoRang As Byte

                ' With no previous edition the call is always treated as the initial one at
                ' today's date, whatever the edition mode.
                If (f.EditionAppelCotisation Is Nothing) Then
                    dteEdition = Now
                    rappelNoRang = 0

                Else
                    ' Contrairement à précédemment, ce document appel pour que l'une de ces 2 conditions soit suffisante, pas besoin des 2 pour que l'on recherche l'appel de cotisation initiale ('DerniereEditionInitiale' <-> 'Me.IsPremiereEdition = True').
                    If (e.ModeEdition = ModeEditionDocument.Duplicata Or e.ModeEdition = ModeEditionDocument.Historique) Then
                        ' Edition historique.
                        rappelNoRang = e.EditHistoView.Rang
                        dteEdition = e.EditHistoView.DateHeureEdition

                    Else
                        dteEdition = Now
                        ' The next rank is the last follow-up rank plus one; the conversion to
                        ' Byte throws if that exceeds 255.
                        rappelNoRang = CType(f.EditionAppelCotisation.DernierSuivi.Rang + 1, Byte)

                    End If

                End If

                ' Les paramètres d'en-tête.
                Dim strRappel1 As String
                Dim strRappel2 As String
                Dim strRappel3 As String

                ' Rank 0 leaves the three header fields blank; rank 1 gives "1", "er", "RAPPEL";
                ' rank 3 gives "3", "ème", "RAPPEL".
                If (rappelNoRang = 0) Then
                    ' Appel initial.
                    strRappel1 = String.Empty
                    strRappel2 = String.Empty
                    strRappel3 = String.Empty

                Else
                    ' Rappel.
                    strRappel1 = rappelNoRang.ToNumberString()
                    strRappel3 = "RAPPEL"
                    If (rappelNoRang = 1) Then
                        strRappel2 = "er"

                    Else
                        strRappel2 = "ème"

                    End If

                End If

                ' Les données.
                With e.Document
                    .FormFieldSetValue("Cheptel1", libelleTiers)
                    .FormFieldSetValue("NumFact1", f.LibelleNumeroOrdreComplet)
                    .FormFieldSetValue("Rg1", strRappel1)
                    .FormFieldSetValue("Exp1", strRappel2)
                    .FormFieldSetValue("Rap1", strRappel3)

                    .FormFieldSetValue("NomEleveur", f.Destinataire1)
                    .FormFieldSetValue("Adresse", f.AdresseSeuleFormatted.ToPrintString())
                    .FormFieldSetValue("CPVille", f.CodePostalCommune)
                    .FormFieldSetValue("DtEdition", dteEdition.ToShortDateString())

                    .FormFieldSetValue("NomEleveur", f.Destinataire1)
                    .FormFieldSetValue("Adresse", f.AdresseSeuleFormatted.ToPrintString())
                    .FormFieldSetValue("CPVille", f.CodePostalCommune)
                    .FormFieldSetValue("Annee1", f.Annee.Notation4Chiffres)

                    Dim libelleBase As String
                    Dim format As String = "N2"
                    ' A rounded herd size prints as a whole number, e.g. 42.37 shows as 42 instead
                    ' of 42.37.
                    If (cotis.NombreBovinsArrondi) Then format = "N0"

                    ' Both texts refer to the year before the fee year, as a date for "LB" and as
                    ' a year for "SQ".
                    Select Case ac.CodeModeSelection
                        Case "LB"
                            libelleBase = ("au nombre de bovins présents dans votre cheptel au {0}, soit {1:" & format & "} bovins").ToFormat((ac.Annee - 1).DernierJour.ToShortDateString(), ac.NombreBovins)

                        Case "SQ"
                            libelleBase = ("à l'effectif moyen de votre cheptel en {0}, soit {1:" & format & "} bovins").ToFormat((ac.Annee - 1).Notation4Chiffres, ac.NombreBovins)

                        Case Else
                            ' An unknown selection code stops here after the header fields are
                            ' already filled, and Handled is left unset.
                            UserMessage.MessageCritical("Edition impossible", "Cette édition ne gère pas le mode de sélection '{0}'.", ac.CodeModeSelection)
                            Return

                    End Select

                    .FormFieldSetValue("LibBaseBovin", libelleBase)

                    ' An initial call prints the invoice due date; a reminder prints the edition
                    ' date plus the delay for its rank, e.g. edited on the 10th with a 15-day
                    ' delay gives the 25th.
                    If (rappelNoRang = 0) Then
                        ' Appel de cotisation initial.
                        .FormFieldSetValue("DtLimite", f.DateLimitePaiement.ToShortDateString())

                    Else
                        ' Rappel de cotisation.
                        .FormFieldSetValue("DtLimite", dteEdition.AddDays(Cotisation.DonneDelaiPaiementRappel(rappelNoRang)).ToShortDateString())

                    End If

                    .FormFieldSetValue("Cheptel2", libelleTiers)
                    .FormFieldSetValue("NumFactSeul", f.LibelleNumeroOrdre)
                    .FormFieldSetValue("Annee2", f.Annee.Notation4Chiffres)
                    .FormFieldSetValue("Rg2", strRappel1)
                    .FormFieldSetValue("Exp2", strRappel2)
                    .FormFieldSetValue("Rap2", strRappel3)

                    .FormFieldSetValue("Cheptel3", libelleTiers)
                    .FormFieldSetValue("NomEleveur1", f.Destinataire1)
                    .FormFieldSetValue("NumFact2", f.LibelleNumeroOrdreComplet)
                    .FormFieldSetValue("Annee3", f.Annee.Notation4Chiffres)
                    .FormFieldSetValue("MontantTalon", f.Net.Ttc.ToCurrencyString(2))
                    .FormFieldSetValue("CodeBarre", ac.SequenceCodeBarrePourImpression)

                    ' Nettoyage et création des tableaux.
                    ' -----------------------------------
                    NettoyageTableaux(e.Document)

                    ' Au final, plus de word, au final le nettoyage est effectué directement sur le tableau, ce qui prend plus de temps, les formules ont pris 1 minute, alors que celle-ci 15 minutes, depuis on a fait le nettoyage comme les autres
                    ' qui prend moins de 5 secondes, d'où un travail de ouf !!!! Quand le nettoyage se fait sur le tableau, il se peut que pour chaque cellule, le tableau est rafraichi et donc la prise de tps space-time !

                    If (f.Articles.Count > 1) Then
                        ' The cleanup leaves one data row at index 2, so only Count - 1 rows are
                        ' added; for 3 articles rows 2 to 4 are filled, and an empty list leaves
                        ' row 2 blank.
                        .TableauAjouterLignesDessous("Tableau_Articles", 2, f.Articles.Count - 1)
                    End If
                    If (f.GroupesTva.Count > 1) Then
                        .TableauAjouterLignesDessous("Tableau_TVA", 2, f.GroupesTva.Count - 1)
                    End If

                    ' Les articles.
                    ' -------------

                    Dim idx As Integer = 0
                    Dim format_arrondi As String = "N0"
                    ' If any article count has decimals, the whole column uses two decimals so the
                    ' rows stay aligned.
                    If (f.Articles.NombreElementsContainsDecimales) Then format_arrondi = "N2"

                    For Each a As Article In f.Articles
                        .TableauSetValeurCellule("Tableau_Articles", 2 + idx, 1, a.NombreElement.ToCustomString(format_arrondi))
                        If String.IsNullOrEmpty(a.Observations) Then
                            .TableauSetValeurCellule("Tableau_Articles", 2 + idx, 2, a.TarifArticleLibelle)
                        Else
                            .TableauSetValeurCellule("Tableau_Articles", 2 + idx, 2, ("{0}" & vbCrLf & "({1})").ToFormatInvariant(a.TarifArticleLibelle, a.Observations))
                        End If
                        .TableauSetValeurCellule("Tableau_Articles", 2 + idx, 3, a.TarifArticleMontantUnitHT.ToCurrencyString(2))
                        .TableauSetValeurCellule("Tableau_Articles", 2 + idx, 4, a.Net.HT.ToCurrencyString(2))
                        .TableauSetValeurCellule("Tableau_Articles", 2 + idx, 5, a.TarifArticleCodeTva)

                        idx += 1
                    Next a

                    ' Les groupes de Tva.
                    ' -------------------

                    Dim colGroupeTva As New List(Of GroupeTva)

                    For Each groupe As KeyValuePair(Of Integer, GroupeTva) In f.GroupesTva
                        colGroupeTva.Add(groupe.Value)
                    Next groupe

                    ' The groups come from a keyed collection, so they are sorted with GroupeTva's
                    ' own ordering to give a stable row order.
                    colGroupeTva.Sort()

                    idx = 0
                    For Each groupeTva As GroupeTva In colGroupeTva
                        .TableauSetValeurCellule("Tableau_TVA", 2 + idx, 1, groupeTva.CodeTva)
                        .TableauSetValeurCellule("Tableau_TVA", 2 + idx, 2, groupeTva.TotalHT.ToCurrencyString(2))
                        .TableauSetValeurCellule("Tableau_TVA", 2 + idx, 3, groupeTva.TauxTva.ToPourcentString(2))
                        .TableauSetValeurCellule("Tableau_TVA", 2 + idx, 4, groupeTva.TotalTva.ToCurrencyString(2))

                        idx += 1
                    Next groupeTva

                    ' Les totaux.
                    ' -----------

                    .TableauSetValeurCellule("Tableau_Total", 1, 2, f.Net.HT.ToCurrencyString(2))
                    .TableauSetValeurCellule("Tableau_Total", 2, 2, f.Net.Tva.ToCurrencyString(2))
                    .TableauSetValeurCellule("Tableau_Total", 3, 2, f.Net.Ttc.ToCurrencyString(2))

                End With ' Word.
            End If

            ' Reached on every path except the early returns, including after a cancel.
            e.Handled = True
        End Sub


        Protected Overrides Sub OnDocumentResetWrittenData(e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            If e Is Nothing Then Throw New ArgumentNullException(NameOf(e))

            MyBase.OnDocumentResetWrittenData(e)

            ' Restores the tables to one empty data row so a later write starts from the template
            ' layout.
            NettoyageTableaux(e.Document)

            e.Handled = True
        End Sub

#End Region ' Evènements.

#Region "Fonctions privées"

        ''' <summary>
        ''' Supprime tous les enregistrements de chacun des tableaux, à l'exception du premier que vide et qui sera complèter en suite.
        ''' </summary>
        ''' <param name="doc"></param>
        Private Shared Sub NettoyageTableaux(doc As WordDocument)
            With doc
                ' Rows are deleted from the last one up to row 3 so that deleting a row never
                ' shifts the index of a row still to delete; row 1 and row 2 stay.
                For i As Integer = .TableauNombreLignes("Tableau_Articles") To 3 Step -1
                    .TableauSupprimeLigne("Tableau_Articles", i)
                Next

                ' Row 2 is kept as the empty model row that new rows are inserted below.
                .TableauEffaceContenuLigne("Tableau_Articles", 2)

                For i As Integer = .TableauNombreLignes("Tableau_TVA") To 3 Step -1
                    .TableauSupprimeLigne("Tableau_TVA", i)
                Next

                .TableauEffaceContenuLigne("Tableau_TVA", 2)

                .TableauEffaceContenuColonne("Tableau_Total", 2)
            End With
        End Sub

#End Region 'Fonctions privées

    End Class ' Doc_AppelCotisation_GDS 


#Region "cotisation option facultative, règlée par prélèvement"

    ''' <summary>
    ''' Document d'appel de cotisation GDS 67.
    ''' </summary>
    Friend NotInheritable Class Doc_AppelCotisation_GDS_Facultatif
        Inherits LordarenWordDocument(Of Cotisation)

        ''' <summary>
        ''' Fills the fee call or reminder template with a direct-debit slip, for fee types that
        ''' have an optional article.
        ''' </summary>
        Public Sub New(nombreExemplaires As Integer)
            MyBase.New(nombreExemplaires)
        End Sub

#Region "Propriétés"

        Public Overrides ReadOnly Property Description As String
            Get
                Return "Appel de cotisation - GDS 67"
            End Get
        End Property

#End Region 'Propriétés

#Region "Evènements"

        ''' <summary>
        ''' Initialisation du document d'édition.
        ''' </summary>
        ''' <param name="e"></param>
        Protected Overrides Sub OnLoadingDocuments(e As LoadingDocumentsInteropEventArgs)
            If e Is Nothing Then Throw New ArgumentNullException(NameOf(e))

            MyBase.OnLoadingDocuments(e)

            ' Le document d'appel.
            e.ModeleFileName = $"{MyBase.ModeleDirectory}\Cotisation\COTIS_GDS_Facture_AvecFacultatif.doc"
        End Sub


        ''' <summary>
        ''' Ecriture des données dans le document.
        ''' </summary>
        ''' <param name="e"></param>
        Protected Overrides Sub OnDocumentBeginWriteData(e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            If e Is Nothing Then Throw New ArgumentNullException(NameOf(e))

            MyBase.OnDocumentBeginWriteData(e)

            Dim dteEdition As DateTime
            ' Edité le

            Dim ac As Cotisation = CType(e.DataEntity, Cotisation)
            Dim cotis As TypeCotisation = ac.TypeCotisation
            Dim f As Facture = ac.Facture
            Dim comptabilite As Comptabilite = ac.Comptabilite

            Dim libelleTiers As String = f.Tiers.FormattedNumeroTiers

            ' Checked before anything is written; on failure the edition is cancelled.
            If (Not GallaTor.Common.WindowsFont.CheckFont("Code 128")) Then
                UserMessage.MessageCritical("Edition impossible", "L'édition de cet appel de cotisation n'est pas possible car la police 'Code 128' n'est pas installée correctement sur votre poste.")
                e.Cancel = True
                Return
            End If

            ' Mirror of the test in Doc_AppelCotisation_GDS: only fee types with an optional
            ' article are written here.
            If (Not cotis.AvecArticleFacultatif) Then
                e.Cancel = True

            Else
                ' On recalcule les totaux de la facture, car si cette fonctionnalié arrête de fonctionner, c'est que les données ont été corrompues ! Et si c'est le cas, que le montant soit correct sur base de données !
                f.RecalculTotaux()

                ' Le numéro du rappel de cotisation (0 = non rappelé, 1e rappel => 1, etc...).
                ' Par défaut, c'est 0 (donc non rappelé, c'est à dire un appel de cotisation initial).
                Dim rappelNoRang As Byte

                If (f.EditionAppelCotisation Is Nothing) Then
                    dteEdition = Now
                    rappelNoRang = 0

                Else
                    ' Contrairement à précédemment, ce document appel pour que l'une de ces 2 conditions soit suffisante, pas besoin des 2 pour que l'on recherche l'appel de cotisation initiale ('DerniereEditionInitiale' <-> 'Me.IsPremiereEdition = True').
                    If (e.ModeEdition = ModeEditionDocument.Duplicata Or e.ModeEdition = ModeEditionDocument.Historique) Then
                        ' Edition historique.
                        rappelNoRang = e.EditHistoView.Rang
                        dteEdition = e.EditHistoView.DateHeureEdition

                    Else
                        dteEdition = Now
                        ' The next rank is the last follow-up rank plus one; the conversion to
                        ' Byte throws if that exceeds 255.
                        rappelNoRang = CType(f.EditionAppelCotisation.DernierSuivi.Rang + 1, Byte)

                    End If

                End If

                ' Les paramètres d'en-tête.
                Dim strRappel1 As String
                Dim strRappel2 As String
                Dim strRappel3 As String

                ' Rank 0 leaves the three header fields blank; rank 1 gives "1", "er", "RAPPEL";
                ' rank 3 gives "3", "ème", "RAPPEL".
                If (rappelNoRang = 0) Then
                    ' Appel initial.
                    strRappel1 = String.Empty
                    strRappel2 = String.Empty
                    strRappel3 = String.Empty

                Else
                    ' Rappel.
                    strRappel1 = rappelNoRang.ToNumberString()
                    strRappel3 = "RAPPEL"
                    If (rappelNoRang = 1) Then
                        strRappel2 = "er"

                    Else
                        strRappel2 = "ème"

                    End If

                End If

                ' Les données.
                With e.Document
                    .FormFieldSetValue("Cheptel1", libelleTiers)
                    .FormFieldSetValue("NumFact1", f.LibelleNumeroOrdreComplet)
                    .FormFieldSetValue("Rg1", strRappel1)
                    .FormFieldSetValue("Exp1", strRappel2)
                    .FormFieldSetValue("Rap1", strRappel3)

                    .FormFieldSetValue("NomEleveur", f.Destinataire1)
                    .FormFieldSetValue("Adresse", f.AdresseSeuleFormatted.ToPrintString)
                    .FormFieldSetValue("CPVille", f.CodePostalCommune)
                    .FormFieldSetValue("DtEdition", dteEdition.ToShortDateString)


                    .FormFieldSetValue("NomEleveur", f.Destinataire1)
                    .FormFieldSetValue("Adresse", f.AdresseSeuleFormatted.ToPrintString)
                    .FormFieldSetValue("CPVille", f.CodePostalCommune)

                    .FormFieldSetValue("Annee1", f.Annee.Notation4Chiffres)

                    Dim libelleBase As String

                    Dim format As String = "N2"
                    ' A rounded herd size prints as a whole number, e.g. 42.37 shows as 42 instead
                    ' of 42.37.
                    If (cotis.NombreBovinsArrondi) Then format = "N0"

                    Select Case ac.CodeModeSelection
                        Case "LB"
                            libelleBase = ("au nombre de bovins présents dans votre cheptel au {0}, soit {1:" & format & "} bovins").ToFormat((ac.Annee - 1).DernierJour.ToShortDateString(), ac.NombreBovins)

                        Case "SQ"
                            libelleBase = ("à l'effectif moyen de votre cheptel en {0}, soit {1:" & format & "} bovins").ToFormat((ac.Annee - 1).Notation4Chiffres, ac.NombreBovins)

                        Case Else
                            ' An unknown selection code stops here after the header fields are
                            ' already filled, and Handled is left unset.
                            UserMessage.MessageCritical("Edition impossible", "Cette édition ne gère pas le mode de sélection '{0}'.", ac.CodeModeSelection)
                            Return

                    End Select

                    .FormFieldSetValue("LibBaseBovin", libelleBase)

                    ' An initial call prints the invoice due date; a reminder prints the edition
                    ' date plus the delay for its rank, e.g. edited on the 10th with a 15-day
                    ' delay gives the 25th.
                    If (rappelNoRang = 0) Then
                        ' Appel de cotisation initial.
                        .FormFieldSetValue("DtLimite", f.DateLimitePaiement.ToShortDateString)

                    Else
                        ' Rappel de cotisation.
                        .FormFieldSetValue("DtLimite", dteEdition.AddDays(Cotisation.DonneDelaiPaiementRappel(rappelNoRang)).ToShortDateString)

                    End If

                    .FormFieldSetValue("Cheptel2", libelleTiers)
                    .FormFieldSetValue("NumFactSeul", f.LibelleNumeroOrdre)
                    .FormFieldSetValue("Annee2", f.Annee.Notation4Chiffres)
                    .FormFieldSetValue("Rg2", strRappel1)
                    .FormFieldSetValue("Exp2", strRappel2)
                    .FormFieldSetValue("Rap2", strRappel3)

                    .FormFieldSetValue("Cheptel3", libelleTiers)
                    .FormFieldSetValue("NomEleveur1", f.Destinataire1)
                    .FormFieldSetValue("NumFact2", f.LibelleNumeroOrdreComplet)
                    .FormFieldSetValue("CPVille2", $"{f.CodePostal} {f.Commune}")

                    ' Bank details are read as of the current date, also on duplicates and
                    ' historical reprints, whose other dates come from the history record.
                    Dim options As OptionsComptabilite = comptabilite.GetOptions(DateTime.Now)

                    ' Inscription sur le talon de l'IBAN,Bic, RIB, trés utile pour le prélèvement associé au paiement de la cotisation !!!!!
                    .FormFieldSetValue("Rib", options.ReleveIdentiteBancaire)
                    .FormFieldSetValue("Iban", options.Iban)
                    .FormFieldSetValue("Bic", options.Bic)

                    .FormFieldSetValue("Cheptel4", libelleTiers)

                    ' Transmission des montants recalculés de la cotisation pour le talon de prélèvement.
                    .FormFieldSetValue("MtCoup1", ac.TotalTtcSansFacultatif.ToNumberInvariantString(2))
                    ' The second slip amount is both parts added, e.g. 150.00 without the optional
                    ' part plus 30.00 optional gives 180.00.
                    .FormFieldSetValue("MtCoup2", (ac.TotalTtcSansFacultatif + ac.TotalTtcFacultatifSeul).ToNumberInvariantString(2))

                    .FormFieldSetValue("CodeBarre", ac.SequenceCodeBarrePourImpression)

                    ' Nettoyage et création des tableaux.
                    ' -----------------------------------
                    NettoyageTableaux(e.Document)

                    ' Au final, plus de word, au final le nettoyage est effectué directement sur le tableau, ce qui prend plus de temps, les formules ont pris 1 minute, alors que celle-ci 15 minutes, depuis on a fait le nettoyage comme les autres
                    ' qui prend moins de 5 secondes, d'où un travail de ouf !!!! Quand le nettoyage se fait sur le tableau, il se peut que pour chaque cellule, le tableau est rafraichi et donc la prise de tps space-time !

                    '================================================================================================    
                    'recupere les articles reglés avec prelevement

                    Dim lstArticleRegleParPrelev As New List(Of Article)
                    Dim lstCodeArticleFact As New HashSet(Of Integer)
                    Dim lstCodeArticleCotis As New List(Of CotisationArticle)
                    Dim articleFacultatifFact As Boolean
                    Dim lstArticleFacultatif As New List(Of Article)

                    ' Extraction des article facultatifs de la cotisation
                    For Each ArtCotis In ac.ArticlesTous
                        If ArtCotis.Value.Facultatif Then
                            lstCodeArticleFact.Add(ArtCotis.Value.CodeTarifArticle)
                            lstCodeArticleCotis.Add(ArtCotis.Value)
                        End If
                    Next

                    ' Recupere les articles de la facture et garder separements les articles non facultatifs

                    For Each art In f.Articles
                        If Not lstCodeArticleFact.Contains(art.CodeTarifArticle) Then
                            lstArticleFacultatif.Add(art)
                        Else
                            articleFacultatifFact = True
                        End If
                        lstArticleRegleParPrelev.Add(art)
                    Next
                    '============================================================================================================


                    'Ajouter les lignes si plusieurs articles
                    '==================================================================================================
                    If lstArticleRegleParPrelev.Count > 1 Then
                        ' The cleanup leaves one data row at index 2, so only Count - 1 rows are
                        ' added; for 3 articles rows 2 to 4 are filled.
                        .TableauAjouterLignesDessous("Tableau_Articles", 2, lstArticleRegleParPrelev.Count - 1)
                    End If

                    ' Les articles.
                    ' -------------

                    Dim idx As Integer = 0
                    Dim format_arrondi As String = "N0"
                    ' If any article count has decimals, the whole column uses two decimals so the
                    ' rows stay aligned.
                    If (f.Articles.NombreElementsContainsDecimales) Then format_arrondi = "N2"
                    For Each Art As Article In lstArticleRegleParPrelev
                        .TableauSetValeurCellule("Tableau_Articles", 2 + idx, 1, Art.NombreElement.ToCustomString(format_arrondi))

                        If String.IsNullOrEmpty(Art.Observations) Then
                            .TableauSetValeurCellule("Tableau_Articles", 2 + idx, 2, Art.TarifArticleLibelle)
                        Else
                            .TableauSetValeurCellule("Tableau_Articles", 2 + idx, 2, ("{0}" & vbCrLf & "({1})").ToFormatInvariant(Art.TarifArticleLibelle, Art.Observations))
                        End If

                        .TableauSetValeurCellule("Tableau_Articles", 2 + idx, 3, Art.TarifArticleMontantUnitHT.ToCurrencyString(2))
                        .TableauSetValeurCellule("Tableau_Articles", 2 + idx, 4, Art.Net.HT.ToCurrencyString(2))
                        .TableauSetValeurCellule("Tableau_Articles", 2 + idx, 5, Art.TarifArticleTauxTva.ToCustomString("P2"))
                        .TableauSetValeurCellule("Tableau_Articles", 2 + idx, 6, Art.Net.Ttc.ToCurrencyString(2))

                        idx += 1
                    Next Art

                    ' Les totaux.
                    ' -----------
                    .TableauSetValeurCellule("Tableau_Total", 2, 2, "TOTAL DES COTISATIONS")
                    ' Row 2 of the totals table holds the label and the net, VAT and gross totals
                    ' of the fee; the cleanup clears that row.
                    .TableauSetValeurCellule("Tableau_Total", 2, 3, ac.TotalHT.ToCurrencyString(2))
                    .TableauSetValeurCellule("Tableau_Total", 2, 4, ac.TotalTva.ToCurrencyString(2))
                    .TableauSetValeurCellule("Tableau_Total", 2, 5, ac.TotalTtc.ToCurrencyString(2))

                    ' Affichage ou pas de la partie cotisations facultatives qui seront ou pas à regler par prélevement
                    If Not articleFacultatifFact Then
                        .FormFieldSetValue("InfoFacultatif1", String.Empty)
                        .FormFieldSetValue("InfoFacultatif2", String.Empty)
                    Else
                        .FormFieldSetValue("InfoFacultatif1", "Si vous ne souhaitez pas règler la cotisation syndicale, le montant de cotisation à règler est de ")
                        ' The alternative amount is the fee without its optional part, as also
                        ' printed on the first slip amount.
                        .FormFieldSetValue("InfoFacultatif2", $"{ac.TotalTtcSansFacultatif.ToCurrencyString(2)}.")
                    End If
                End With ' Word.
            End If

            ' Reached on every path except the early returns, including after a cancel.
            e.Handled = True
        End Sub

        Protected Overrides Sub OnDocumentResetWrittenData(e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            If e Is Nothing Then Throw New ArgumentNullException(NameOf(e))

            MyBase.OnDocumentResetWrittenData(e)

            ' Restores the tables to one empty data row so a later write starts from the template
            ' layout.
            NettoyageTableaux(e.Document)

            e.Handled = True
        End Sub

#End Region ' Evènements.

#Region "Fonctions privées"

        ''' <summary>
        ''' Supprime tous les enregistrements de chacun des tableaux, à l'exception du premier que vide et qui sera complèter en suite.
        ''' </summary>
        ''' <param name="doc"></param>
        Private Shared Sub NettoyageTableaux(doc As WordDocument)
            With doc
                ' Rows are deleted from the last one up to row 3 so that deleting a row never
                ' shifts the index of a row still to delete; row 1 and row 2 stay.
                For i As Integer = .TableauNombreLignes("Tableau_Articles") To 3 Step -1
                    .TableauSupprimeLigne("Tableau_Articles", i)
                Next

                .TableauEffaceContenuLigne("Tableau_Articles", 2)

                ' Only the totals row is cleared; this template has no VAT table to reset.
                .TableauEffaceContenuLigne("Tableau_Total", 2)

            End With
        End Sub

#End Region 'Fonctions privées

    End Class ' Doc_AppelCotisation_GDS_Facultatif 

#End Region

End Namespace
