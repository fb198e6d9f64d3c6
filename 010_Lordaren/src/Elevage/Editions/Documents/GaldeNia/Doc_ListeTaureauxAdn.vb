' Produces, for one herd, a Word list of candidate bulls for DNA analysis, with two tables of
' animals and a block of prices. OnLoadingDocuments picks the template from the tariff year.
' OnDocumentBeginWriteData skips duplicate runs and otherwise hands over to Write. Write sorts the
' herd's potential bulls into three groups, may cancel an empty document, fills bookmarks and
' table rows, works out a pricing period from the edition date, then loads tariffs and fills the
' form fields of the template. Template choice and the set of form fields both depend on the same
' year limits, 2021 and 2024. NettoyageTableaux, used by Write and by the reset handler, brings
' both tables back to a single data row at row 3.
Imports Lordaren.Elevage.Objets.Belterex.Statistiques
Imports Lordaren.Facturation.Objets
Imports GallaTor.Office.Interop
Imports Lordaren.Core.Editions
Imports System.Runtime
Imports GallaTor.Extensions
Imports GallaTor.Objets.References

Namespace Elevage.Editions.Documents.GaldeNia
''' <summary>
''' Word edition built from a Cheptel. The three read-only fields are set once in the constructor
''' and steer template choice, cancellation and the age filter.
''' </summary>
Friend NotInheritable Class Doc_ListeTaureauxAdn
    Inherits LordarenWordDocument(Of Objets.Belterex.Cheptel)

#Region " Champs privés "

    ''' <summary>
    ''' Année tarifaire du document
    ''' </summary>
    Private ReadOnly _Annee As Annee

    ''' <summary>
    ''' Mode d'édition de la liste
    ''' </summary>
    Private ReadOnly _Mode As ModeEditionListeTaureauxAdn

    ''' <summary>
    ''' Âge minimal (en mois) des mâles sans référence génétique et sans descendants
    ''' </summary>
    Private ReadOnly _LimiteAgeMois As Integer

#End Region

#Region " Constructeur "

    ''' <summary>
    ''' Constructeur
    ''' </summary>
    ''' <param name="annee">Année tarifaire correspondante</param>
    ''' <param name="mode">Mode d'édition de la liste</param>
    ''' <param name="limiteAgeMois">Âge minimal en mois des mâles sans descendants</param>
    ''' <exception cref="ArgumentNullException"><paramref name="annee"/> est à <c>Nothing</c></exception>
    Public Sub New(ByVal nombreExemplaires As Integer, ByVal annee As Annee, ByVal mode As ModeEditionListeTaureauxAdn, ByVal limiteAgeMois As Integer)
        MyBase.New(nombreExemplaires)
        ' Only the year is checked. The mode and the age limit are taken as given.
        If annee Is Nothing Then
            Throw New ArgumentNullException("annee")
        Else
            Me._Annee = annee
        End If
        Me._Mode = mode
        ' No range check here. Write negates this value into Date.Now.AddMonths. With 18, it keeps
        ' males born at least 18 months before the current clock, and 0 keeps any male born up to
        ' now. The cutoff follows the clock even on a reedition.
        Me._LimiteAgeMois = limiteAgeMois
    End Sub

#End Region

    Public Overrides ReadOnly Property Description As String
        Get
            Return "Liste des taureaux pour analyse A.D.N"
        End Get
    End Property

#Region "Events d'éditions"

#Region "Document"

    Protected Overrides Sub OnLoadingDocuments(ByVal e As GallaTor.Objets.Editions.LoadingDocumentsInteropEventArgs)
        If e Is Nothing Then
            Throw New ArgumentNullException("e")
        End If
        MyBase.OnLoadingDocuments(e)

        ' Annee is compared directly with integers. A 2022 tariff year falls in the second branch
        ' and gets the v2021 template, and 2024 or later gets v2024. Write uses the same limits,
        ' so its form fields match the template loaded here.
        If Me._Annee < 2021 Then
            e.ModeleFileName = Me.ModeleDirectory & "\CPB\CAIAE - Liste des taureaux pour analyse ADN.doc"
        ElseIf Me._Annee < 2024 Then
            e.ModeleFileName = Me.ModeleDirectory & "\CPB\CAIAE - Liste des taureaux pour analyse ADN - v2021.doc"
        Else
            e.ModeleFileName = Me.ModeleDirectory & "\CPB\CAIAE - Liste des taureaux pour analyse ADN - v2024.doc"
        End If
    End Sub

    Protected Overrides Sub OnDocumentBeginWriteData(ByVal e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of Objets.Belterex.Cheptel, WordDocument))
        If e Is Nothing Then
            Throw New ArgumentNullException("e")
        End If
        MyBase.OnDocumentBeginWriteData(e)
        ' Si on est en mode "Duplicata", on ne calcule pas.
        ' Afin de ne pas relancer inutilement des Calculs Statistiques qui, en plus, ne reflètent plus du tout la réalité.
        If e.ModeEdition = GallaTor.Objets.Editions.ModeEditionDocument.Duplicata Then
            ' Donc si on est en mode "Duplicata", on annule cet événement (et donc le tri des tableaux)
            e.Cancel = True
            e.Handled = True
        Else
            ' Write sets Handled itself as well. It may also set Cancel when no male qualifies.
            Me.Write(e)
            e.Handled = True
        End If
    End Sub

    Private Overloads Sub Write(ByVal e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of Objets.Belterex.Cheptel, WordDocument))
        MyBase.OnDocumentBeginWriteData(e)

        Dim cheptel As Objets.Belterex.Cheptel = e.DataEntity
        Dim dateEdition As DateTime
        ' A reedition reuses the stored timestamp of the first edition, so the pricing period and
        ' tariffs below match the original document rather than today's date.
        If e.ModeEdition = GallaTor.Objets.Editions.ModeEditionDocument.Reedition Then
            dateEdition = e.EditHistoView.DateHeureEdition
        Else
            dateEdition = DateTime.Now
        End If

        ' Liste des potentiellement vendables
        Dim coll_apport As Objets.Belterex.Statistiques.TaureauPotentielCollection

        ' Group 1 holds males with a genetic reference, oldest first, and goes to Tab1.
        coll_apport = Objets.Belterex.Statistiques.TaureauPotentielCollection.NewInstance((From tx In cheptel.TaureauxPotentiels
                                                                    Where tx.HasReferenceGenetique
                                                                    Select tx
                                                                    Order By tx.DateNaissance))
        ' Group 2 holds males without a reference that have descendants. The next group holds
        ' males with neither that are old enough. The groups cannot overlap. A young male with no
        ' reference and no descendants lands in none of them.
        Dim coll_NS As Objets.Belterex.Statistiques.TaureauPotentielCollection = Objets.Belterex.Statistiques.TaureauPotentielCollection.NewInstance((From tx In cheptel.TaureauxPotentiels
                                                                    Where (Not tx.HasReferenceGenetique) And tx.HasDescendants
                                                                    Select tx
                                                                    Order By tx.DateNaissance))
        ' 2ième catégorie : "Supposition de paternité sur descendants" pour les mâles sans descendants.
        ' Autoriser les animaux sans naissance au-delà de la limite d'âge (en mois)
        Dim coll_SansRg As TaureauPotentielCollection = TaureauPotentielCollection.NewInstance(
            (From tx In cheptel.TaureauxPotentiels
             Where (Not tx.HasReferenceGenetique) And
               (Not tx.HasDescendants) And
               tx.DateNaissance <= Date.Now.AddMonths(Me._LimiteAgeMois * -1)
             Select tx
             Order By tx.DateNaissance))


        ' Arrêt immédiat de la procédure en cas de cheptel sans aucun mâle ou sans intérêt pour l'analyse ADN
        If Me._Mode = ModeEditionListeTaureauxAdn.UniquementSiMalesTrouves AndAlso coll_apport.Count + coll_NS.Count + coll_SansRg.Count = 0 Then
            ' Only in the UniquementSiMalesTrouves mode is a herd with all three groups empty
            ' dropped. In any other mode the document is still produced, with empty tables and the
            ' price block.
            e.Cancel = True
            e.Handled = True
            Return
        End If

        With e.Document
            ' Champs de fusion
            .BookmarkSetTexte("Cheptel", cheptel.FormattedNumeroTiers)
            .BookmarkSetTexte("NomEleveur", cheptel.Destinataire1)

            .BookmarkSetTexte("Cheptel1", cheptel.FormattedNumeroTiers)
            .BookmarkSetTexte("NomEleveur1", cheptel.Destinataire1)

            ' Nettoyage des tableaux de dates si pas de mâles
            NettoyageTableaux(e.Document)

            ' Ajout des lignes de tableau pour les potentialités d'apport
            If coll_apport.Count > 1 Then
                ' After cleaning, row 3 is the only data row, so count minus one rows are added
                ' below it. With 4 bulls, 3 rows are added and the data fills rows 3 to 6. With 0
                ' or 1 bull, nothing is added.
                .TableauAjouterLignesDessous("Tab1", 3, coll_apport.Count - 1)
            End If

            ' Ajout des lignes de tableau pour les potentialités de vente
            If coll_NS.Count + coll_SansRg.Count > 1 Then
                ' Tab2 is sized for group 2 and group 3 together, since both are written into it
                ' one after the other.
                .TableauAjouterLignesDessous("Tab2", 3, coll_NS.Count + coll_SansRg.Count - 1)
            End If

            ' On remplit le tableau 1 avec les données disponibles
            Dim indexL As Integer = 0
            For Each taureauPoten In coll_apport
                ' The first data row is row 3, and each bull moves one row down through indexL.
                .TableauSetValeurCellule("Tab1", 3 + indexL, 1, taureauPoten.NumBovinFormatted)
                .TableauSetValeurCellule("Tab1", 3 + indexL, 2, taureauPoten.Nom)
                .TableauSetValeurCellule("Tab1", 3 + indexL, 3, taureauPoten.DateNaissance.ToShortDateString)
                .TableauSetValeurCellule("Tab1", 3 + indexL, 4, taureauPoten.TypeRacialPere)
                .TableauSetValeurCellule("Tab1", 3 + indexL, 5, taureauPoten.TypeRacialMere)
                .TableauSetValeurCellule("Tab1", 3 + indexL, 6, taureauPoten.TypeRacialSujet)
                .TableauSetValeurCellule("Tab1", 3 + indexL, 7, taureauPoten.DerniereReferenceGenetique)
                .TableauSetValeurCellule("Tab1", 3 + indexL, 8, taureauPoten.DateDerniereReferenceGenetique.ToShortDateString)
                indexL += 1
            Next

            ' On remplis le tableau 2 avec les données disponibles
            indexL = 0
            ' Concat keeps group 2 first and then group 3, each still sorted by birth date. Column
            ' 7 gets no data from the bull.
            For Each taureauPoten In coll_NS.Concat(coll_SansRg)
                .TableauSetValeurCellule("Tab2", 3 + indexL, 1, taureauPoten.NumBovinFormatted)
                .TableauSetValeurCellule("Tab2", 3 + indexL, 2, taureauPoten.Nom)
                .TableauSetValeurCellule("Tab2", 3 + indexL, 3, taureauPoten.DateNaissance.ToShortDateString)
                .TableauSetValeurCellule("Tab2", 3 + indexL, 4, taureauPoten.TypeRacialPere)
                .TableauSetValeurCellule("Tab2", 3 + indexL, 5, taureauPoten.TypeRacialMere)
                .TableauSetValeurCellule("Tab2", 3 + indexL, 6, taureauPoten.TypeRacialSujet)
                If indexL > 0 Then
                    ' Column 7 of row 3 keeps its template content, because NettoyageTableaux
                    ' never clears it in Tab2. Each added row gets a copy of that cell. Row 3
                    ' itself needs no copy, hence the index test.
                    .TableauCopieCellule("Tab2", 3, 7, 3 + indexL, 7)
                End If
                indexL += 1
            Next

            Dim dateDebut As DateTime
            Dim dateFin As DateTime
            ' For editions in 2023 to 2025, the season runs from September to August. The first
            ' half of 2023 starts in July of the previous year. Example: May 2024 gives 01/09/2023
            ' to 31/08/2024, March 2023 gives 01/07/2022 to 31/08/2023, and October 2025 gives
            ' 01/09/2025 to 30/06/2026. Other years use July to June: March 2026 gives 01/07/2025
            ' to 30/06/2026.
            If dateEdition.Year = 2023 Or dateEdition.Year = 2024 Or dateEdition.Year = 2025 Then
                If dateEdition.Month <= 8 Then
                    dateDebut = New DateTime(dateEdition.Year - 1, If(dateEdition.Year = 2023, 7, 9), 1)
                    dateFin = New DateTime(dateEdition.Year, 8, 31)
                Else
                    dateDebut = New DateTime(dateEdition.Year, 9, 1)
                    dateFin = New DateTime(dateEdition.Year + 1, 6, 30)
                End If
            Else
                If dateEdition.Month <= 6 Then
                    dateDebut = New DateTime(dateEdition.Year - 1, 7, 1)
                    dateFin = New DateTime(dateEdition.Year, 6, 30)
                Else
                    dateDebut = New DateTime(dateEdition.Year, 7, 1)
                    dateFin = New DateTime(dateEdition.Year + 1, 6, 30)
                End If
            End If

            ' Tarif Génotypage et Filiation (Caractères)
            Dim tfGenoFiliation As TarifArticle = TarifArticle.Load(dateDebut, GaldeNiaGlobals.ServiceElevageSyroren, "CPB", "ADN_GENOTY")
            ' Tariffs are read at the start of the period, so the prices shown are those in force
            ' on dateDebut. A missing tariff throws and stops the mail merge, even with bookmarks
            ' and tables already filled.
            If tfGenoFiliation Is Nothing Then
                Throw New InvalidOperationException("Impossible de charger le tarif '" & "CPB" & "__" & "ADN_GENOTY" & "' à la date du " & dateDebut.ToShortDateString() & ". Le publipostage va s'arrêter.")
            End If

            ' Tarif Supplémenaire Test de filiation si besoin
            Dim tfadnConFi As TarifArticle = TarifArticle.Load(dateDebut, GaldeNiaGlobals.ServiceElevageSyroren, "CPB", "ADN_CON_FI")
            If tfadnConFi Is Nothing Then
                Throw New InvalidOperationException("Impossible de charger le tarif '" & "CPB" & "__" & "ADN_CON_FI" & "' à la date du " & dateDebut.ToShortDateString() & ". Le publipostage va s'arrêter.")
            End If

            ' These branches use the same year limits as OnLoadingDocuments. Each one writes only
            ' the form fields that its own template contains.
            If Me._Annee < 2021 Then
                ' The year shown comes from the period start, not from _Annee. An edition in March
                ' 2020 prints the year of 01/07/2019.
                Dim _AnEdition As New Annee(dateDebut)
                Dim _tarif As String = "(Tarif " & _AnEdition.Notation4Chiffres & ")"

                ' Tarif Déplacement Forfaitaire (inclus le prélevement ADN F01)
                Dim tfAdnApass As TarifArticle = TarifArticle.Load(dateDebut, GaldeNiaGlobals.ServiceElevageSyroren, "CPB", "ADN_PASS_A")
                If tfAdnApass Is Nothing Then
                    Throw New InvalidOperationException("Impossible de charger le tarif '" & "CPB" & "__" & "ADN_PASS_A" & "' à la date du " & dateDebut.ToShortDateString() & ". Le publipostage va s'arrêter.")
                End If
                .FormFieldSetValue("PrixForfDepl", tfAdnApass.MontantUnitHT.ToNumberString(2))
                .FormFieldSetValue("PrixGenotypage", tfGenoFiliation.MontantUnitHT.ToNumberString(2))
                .FormFieldSetValue("PrixTestFil", tfadnConFi.MontantUnitHT.ToNumberString(2))
                .FormFieldSetValue("AnTarif1", _tarif)
                .FormFieldSetValue("AnTarif2", _tarif)
                .FormFieldSetValue("AnTarif3", _tarif)

            ElseIf Me._Annee < 2024 Then

                ' The titled period is the one just computed, built from the short date format of
                ' the current culture.
                Dim PeriodeMaj As String = "Tarifs valable pour la période du " & dateDebut.ToShortDateString() & " au " & dateFin.ToShortDateString
                .FormFieldSetValue("TitreTarification", PeriodeMaj)

                ' Tarif Déplacement Forfaitaire (inclus le prélevement ADN F01)
                Dim tfAdnApass As TarifArticle = TarifArticle.Load(dateDebut, GaldeNiaGlobals.ServiceElevageSyroren, "CPB", "ADN_PASS_A")
                If tfAdnApass Is Nothing Then
                    Throw New InvalidOperationException("Impossible de charger le tarif '" & "CPB" & "__" & "ADN_PASS_A" & "' à la date du " & dateDebut.ToShortDateString() & ". Le publipostage va s'arrêter.")
                End If

                ' Tarif Génotypage mère et taureau en cas de filiation
                Dim tfAdnGenMV As TarifArticle = TarifArticle.Load(dateDebut, GaldeNiaGlobals.ServiceElevageSyroren, "CPB", "ADN_GEN_MV")
                If tfAdnGenMV Is Nothing Then
                    Throw New InvalidOperationException("Impossible de charger le tarif '" & "CPB" & "__" & "ADN_GEN_MV" & "' à la date du " & dateDebut.ToShortDateString() & ". Le publipostage va s'arrêter.")
                End If

                ' Valeurs du tableau
                .FormFieldSetValue("PrixForfDepl", tfAdnApass.MontantUnitHT.ToNumberString(2))
                .FormFieldSetValue("PrixGenoMereTx", tfAdnGenMV.MontantUnitHT.ToNumberString(2))
                ' The extra filiation test price appears twice, once for the mother-and-bull
                ' genotyping row and once for the bull-only row.
                .FormFieldSetValue("PrixTestFil1", tfadnConFi.MontantUnitHT.ToNumberString(2))

                .FormFieldSetValue("PrixGenoTxSeul", tfGenoFiliation.MontantUnitHT.ToNumberString(2))
                .FormFieldSetValue("PrixTestFil2", tfadnConFi.MontantUnitHT.ToNumberString(2))

            Else

                ' From 2024 on, the flat travel tariff is not loaded and PrixForfDepl is not
                ' written, so only the genotyping and filiation prices appear.
                Dim PeriodeMaj As String = "Tarifs valable pour la période du " & dateDebut.ToShortDateString() & " au " & dateFin.ToShortDateString
                .FormFieldSetValue("TitreTarification", PeriodeMaj)

                ' Tarif Génotypage mère et taureau en cas de filiation
                Dim tfAdnGenMV As TarifArticle = TarifArticle.Load(dateDebut, GaldeNiaGlobals.ServiceElevageSyroren, "CPB", "ADN_GEN_MV")
                If tfAdnGenMV Is Nothing Then
                    Throw New InvalidOperationException("Impossible de charger le tarif '" & "CPB" & "__" & "ADN_GEN_MV" & "' à la date du " & dateDebut.ToShortDateString() & ". Le publipostage va s'arrêter.")
                End If

                ' Valeurs du tableau
                .FormFieldSetValue("PrixGenoMereTx", tfAdnGenMV.MontantUnitHT.ToNumberString(2))
                .FormFieldSetValue("PrixTestFil1", tfadnConFi.MontantUnitHT.ToNumberString(2))

                .FormFieldSetValue("PrixGenoTxSeul", tfGenoFiliation.MontantUnitHT.ToNumberString(2))
                .FormFieldSetValue("PrixTestFil2", tfadnConFi.MontantUnitHT.ToNumberString(2))

            End If

        End With
        ' Handled stops further default processing of this event for the document.
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Resetting brings the tables back to their template shape, so a later Write can size and fill
    ''' them again from row 3.
    ''' </summary>
    Protected Overrides Sub OnDocumentResetWrittenData(ByVal e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of Objets.Belterex.Cheptel, WordDocument))
        If e Is Nothing Then
            Throw New ArgumentNullException("e")
        End If
        MyBase.OnDocumentResetWrittenData(e)
        NettoyageTableaux(e.Document)
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Shared and stateless, this method works only on the document it is given. Both Write and the
    ''' reset rely on it leaving exactly one data row at row 3 in each table.
    ''' </summary>
    Private Shared Sub NettoyageTableaux(ByVal doc As WordDocument)
        With doc
            ' Efface les accumulations de lignes en surnombre et efface le contenu des lignes
            For ln As Integer = .TableauNombreLignes("Tab1") To 4 Step -1
                .TableauSupprimeLigne("Tab1", ln)
            Next
            .TableauEffaceContenuLigne("Tab1", 3)

            ' Efface les accumulations de lignes en surnombre et efface le contenu des lignes
            For ln As Integer = .TableauNombreLignes("Tab2") To 4 Step -1
                .TableauSupprimeLigne("Tab2", ln)
            Next
            ' Only columns 1 to 6 of Tab2 are cleared. Column 7 keeps the template content that
            ' Write copies into each added row.
            .TableauSetValeurCellule("Tab2", 3, 1, String.Empty)
            .TableauSetValeurCellule("Tab2", 3, 2, String.Empty)
            .TableauSetValeurCellule("Tab2", 3, 3, String.Empty)
            .TableauSetValeurCellule("Tab2", 3, 4, String.Empty)
            .TableauSetValeurCellule("Tab2", 3, 5, String.Empty)
            .TableauSetValeurCellule("Tab2", 3, 6, String.Empty)
        End With
    End Sub

#End Region

#End Region

    End Class


End Namespace
