Imports GallaTor.UI.Core
Imports Lordaren.InterServices
Imports GallaTor.UI.Specialized
Imports Lordaren.Facturation.Objets
Imports Lordaren.InterServices.Objets
Imports GallaTor.Objets.References
Imports GallaTor.Data

Namespace Forms.Commandes
''' <summary>
''' Builds one template order and saves a copy of it for each selected tiers. The tiers come from
''' manual entry or from the first column of an Excel sheet.
''' </summary>
Public NotInheritable Class CommandesMasse
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

    Private _Tiers As TiersCollection
    Private _Articles As CdeArticleCollection
    Private _LockCompteElements As Boolean

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        Me.InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Me.ctlAnnee.FillAnnees(2009)
        ' The collections are created here but bound only when the form is loaded.
        _Tiers = TiersCollection.NewInstance
        _Articles = CdeArticleCollection.NewInstance
        Me.ctlOpenFile.Filter = "Fichier Excel (*.xls, *.xlsx)|*.xls;*.xlsx"

    End Sub

    Private Sub Form_FormLoaded(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FormLoaded

        Me.Cursor = Cursors.Default
        ' The value date is set before the combos are loaded, because prestations and tariffs both
        ' depend on it.
        Me.txtDateValeur.Value = Date.Now.Date

        Me.LoadCombos()
        Me.dBindTiers.DataSource = _Tiers
        Me.dBindArticles.DataSource = _Articles
    End Sub

#Region " Boutons "

    Private Sub Btn_Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Fermer.Click

        Me.Close()
    End Sub

#End Region

#Region " Articles "

    Private Sub btnAjouterArticle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAjouterArticle.Click

        ' A quantity of zero or less, or no tariff chosen, makes the click do nothing without any
        ' message.
        If (Me.txtQuantiteArticle.Value > 0) AndAlso (Me.cmbTarifsArticle.SelectedModel IsNot Nothing) Then

            ' Nouvel article
            Dim nouvArt As CdeArticle = New CdeArticle()

            nouvArt.NombreElement = Me.txtQuantiteArticle.Value
            nouvArt.TarifArticle = CType(Me.cmbTarifsArticle.SelectedModel, TarifArticle)
            nouvArt.Observations = Me.txtCommentaireArticle.Text

            ' On ajoute le nouvel article à a liste
            _Articles.Add(nouvArt)
            Me.dBindArticles.ResetBindings(False)
            Me.ResetArticle()
        End If

    End Sub

    Private Sub btnSupprimerArticle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSupprimerArticle.Click
        ' On va tout simplement supprimer l'article actuellement sélectionné par le grid

        If (Me.dBindArticles.Current IsNot Nothing) Then
            Me.dBindArticles.RemoveCurrent()
        End If

    End Sub

#End Region

#Region " Tiers "

    Private Sub btnAjouterTiers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAjouterTiers.Click

        If Me.ctlTiers.Tiers IsNot Nothing Then
            If Me.AddTiers(ctlTiers.Tiers) Then
                Me.ctlTiers.Reset()
                Me.ctlTiers.Focus()
                Me.dBindTiers.ResetBindings(False)
            End If
        End If
    End Sub

    Private Sub btnSupprimerTiers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSupprimerTiers.Click

        If (Me.dBindTiers.Current IsNot Nothing) Then
            Me.dBindTiers.RemoveCurrent()
        End If

    End Sub

    Private Sub btnLoadTiers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoadTiers.Click

        If Me.ctlOpenFile.FichierIsValid AndAlso (Not String.IsNullOrEmpty(Me.txtNomFeuille.Text)) Then
            ' If the user keeps the current list, the imported tiers are appended to it and
            ' existing ones are reported as duplicates.
            If _Tiers.Count > 0 Then
                If UserMessage.MessageQuestion(MessageQuestionType.YesNo, "Effacer la liste ?", "Avant de charger les tiers du fichier, voulez-vous effacer la liste de tiers actuelle ?") = UserMessageResponse.Yes Then
                    Me.EffacerTiers()
                End If
            End If

            Dim numItems As Integer = 0

            Me.ResetActions()

            Dim impTiers As ImportTiersCollection = ImportTiersCollection.Load(Me.ctlOpenFile.Fichier.FullName, Me.txtNomFeuille.Text, TypeTiersEnum.Cheptel, AddressOf Me.HandleBaseFormEvents)
            If impTiers Is Nothing Then
                UserMessage.MessageCritical("Importation d'une liste de tiers", "L'importation n'a pas pu être réalisée suite à une erreur." & Environment.NewLine & "RAPPEL : Le fichier Excel doit contenir la liste des tiers dans la première colonne à partir de la première ligne.")
            Else
                Me.CursorSetHourglass()
                _LockCompteElements = True
                For Each imp As ImportTiers In impTiers
                    If imp.TiersIsValid Then
                        If Me.AddTiers(imp.Tiers) Then
                            numItems += 1
                        End If
                    Else
                        UserMessage.MessageCritical("Importation d'une liste de tiers", "L'importation du tiers '{0}' n'a pas été réalisée, car le tiers n'existe pas dans la base de données.", imp.NumeroTiers)
                    End If
                Next
                ' numItems excludes unknown tiers and duplicates. For example, 10 rows with 2
                ' unknown tiers and 1 already listed give 7 of 10.
                UserMessage.MessageInformation("Importation d'une liste de tiers", "L'importation est terminée. Elle a permis de récupérer {0} tiers sur les {1} tiers contenus dans le fichier Excel.", numItems, impTiers.Count)
            End If
            Me.CursorSetDefaut()
            _LockCompteElements = False
            Me.CompteElements()
            Me.dBindTiers.ResetBindings(False)
        End If

    End Sub


#End Region

#Region " Traitement des commandes "

    Private Sub btnCreerCommandes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreerCommandes.Click

        ' Vérification des articles
        If (_Articles IsNot Nothing) AndAlso (_Articles.Count <> 0) AndAlso (_Tiers IsNot Nothing) AndAlso (_Tiers.NombreTotalSelectionne <> 0) Then

            ' Avant de faire quo que ce soit, on va purger la liste des articles
            _Articles.ClearUselessObjects()

            ' On va créer un commande type
            Dim cdeType As Commande = New Commande()
            With cdeType
                .Organisme = Me.ctlOrganisme.Organisme
                .Prestation = CType(Me.cmbPrestations.SelectedModel, Objets.Prestation)
                .DateValeur = Me.txtDateValeur.Value
                .TypeFacture = Me.cmbTypeFacture.SelectedValue.ToString
                .Annee = Me.ctlAnnee.Annee
                ' On affecte des données inutiles à cette étape
                .CodeFabricant = String.Empty
                .TypePaiement = String.Empty
                .DetailPaiement = String.Empty
                .Commentaire = Me.txtObservations.Text
                ' Interface 4
                .MoisCL = String.Empty
                .DateRealisationPrestation = Me.txtDateRealisationPrestation.Value

                ' On suppose qu'il y a maintenant des articles à traiter
                ' On va ajouter la liste des articles sélectionnés
                For Each art As CdeArticle In _Articles
                    ' The template holds the same CdeArticle objects as the article grid, not new
                    ' ones.
                    .Articles.Add(art)
                Next

            End With


            ' On va maintenant boucler sur la liste des tiers et traiter les commandes à la volée si oui/non demandé
            Dim iii As Integer = 0         ' Compteur pour la liste de la boucle
            Dim compteCreationCde As Integer = 0         ' Permet de compter le nombre de commandes créées
            Dim numEtape As Integer = 0         ' Compteur pour la progression de la barre

            If UserMessage.MessageQuestion(MessageQuestionType.YesNo, "Créer les prestations sur la base du modèle ?", "Vous êtes sur le point de créer {0} factures basées sur ce modéle type pour la liste des tiers sélectionnés. Voulez-vous continer ?", _Tiers.NombreTotalSelectionne) = UserMessageResponse.No Then
                ' The jump skips only the treatment. The cursor and the lock have not been changed
                ' yet, so nothing needs restoring.
                GoTo EndTraitementCdes
            End If

            ' On commence ici le traitement
            Me.CursorSetHourglass()
            ' While locked, the recount is skipped for each ListChanged raised by RemoveAt. The
            ' flag must be cleared and CompteElements called once after the loop, or the status
            ' and buttons stay stale.
            _LockCompteElements = True
            Me.StatusSetInfo(FormIcons.Processing, "Début du traitement ...")
            ' The maximum is the count before the loop, because the list shrinks as orders are
            ' saved. numEtape grows on every pass, so it ends exactly at that count.
            Me.ProgressBarInitialize(_Tiers.Count)

            ' The index only advances when the current tiers stays in the list. A saved tiers is
            ' removed, so the next one shifts into the same index. For example, with three
            ' selected tiers where the first saves and the second fails, the indexes go 0, 0, 1
            ' and the loop ends with the failed tiers alone at index 0.
            Do While (iii < _Tiers.Count)
                numEtape += 1
                Me.StatusSetInfo(FormIcons.Processing, "Traitement du tiers {0} ...", _Tiers(iii).FormattedNumeroTiers)
                Me.ProgressBarSetValue(numEtape)

                If _Tiers(iii).Selected Then
                    ' On crée la commande 
                    Dim cdeEnCours As Commande = cdeType.Copy

                    ' Every order is built from the same template. Only the tiers number is set
                    ' per order.
                    cdeEnCours.NumeroTiers = _Tiers(iii).NumeroTiers
                    ' Création de la commande
                    If cdeEnCours.SaveToDatabase() Then
                        ' Removing saved tiers leaves only unselected tiers and those whose save
                        ' failed. Running the treatment again therefore never creates a second
                        ' order for a tiers already processed.
                        _Tiers.RemoveAt(iii)
                        compteCreationCde += 1
                    Else
                        iii += 1        ' La commande n'a pas été créée, le tiers reste dans la liste
                    End If
                Else
                    iii += 1        ' Incrémente uniquement si l'objet n'a pas été supprimé de la liste
                End If

            Loop
            Me.ProgressBarReset()
            Me.StatusClearInfo()
            Me.CursorSetDefaut()
            _LockCompteElements = False
            Me.CompteElements()

            ' The count covers saved orders only. Tiers whose save failed remain listed for
            ' another attempt.
            UserMessage.MessageInformation("Commandes/prestations crées !", "Le traitement est terminé. Il a permis la préparation de {0} factures.", compteCreationCde)

EndTraitementCdes:


        End If
    End Sub

#End Region

    Private Sub btnEffacerArticles_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEffacerArticles.Click
        Me.EffacerArticles()
    End Sub

    Private Sub btnEffacerTiers_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEffacerTiers.Click
        Me.EffacerTiers()
    End Sub

    Private Sub dGridTiers_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dGridTiers.CurrentCellDirtyStateChanged

        ' This fixes the issue where the DataGridViewCheckBoxColumn only partially
        ' checks/unchecks a cell after being clicked
        If TypeOf dGridTiers.CurrentCell Is DataGridViewCheckBoxCell Then

            ' Committing at once writes the checkbox into the Selected property, so the selection
            ' count below reflects the new state.
            dGridTiers.CommitEdit(DataGridViewDataErrorContexts.Commit)


            Me.CompteElements()
            Me.dBindTiers.ResetCurrentItem()

        End If
    End Sub

    Private Sub dGridTiers_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles dGridTiers.DataError
        ' Suite à adaptation de la source du datagrid, on peut avoir une erreur lors de la sélection du datagrid
        ' Ce contrôle vérifie si l'erreur est liée à ce problème. Si oui, on abandonne la gestion de l'évènement courant

        If (e.Context = DataGridViewDataErrorContexts.Display) Then
            ' L'erreur est de type Context.Display, c'est à dire une erreur lors d'un déplacement dans le DataGridView
            ' On annule donc l'évènement courant 
            e.Cancel = True
            Return          ' On sort tout simplement de la méthode
        End If

    End Sub

#Region " MultiSelect Listes "

    Private Sub MultiSel_Liste_SelectAll(ByVal sender As Object, ByVal e As System.EventArgs) Handles MultiSel_Liste.SelectAll
        _Tiers.SelectAll()
        Me.CompteElements()
    End Sub

    Private Sub MultiSel_Liste_SelectNone(ByVal sender As Object, ByVal e As System.EventArgs) Handles MultiSel_Liste.SelectNone
        _Tiers.SelectNone()
        Me.CompteElements()
    End Sub

    Protected Overrides Sub OnCompteElements(ByVal e As System.EventArgs)

        ' Set during bulk import and order creation, and cleared before a final explicit recount.
        If _LockCompteElements Then
            Return
        End If

        MyBase.OnCompteElements(e)

        ' An empty list shows 0 selected without asking the collection.
        If dBindTiers.Count = 0 Then
            Me.StatusSetInfo(FormIcons.Information, "Nb tiers : {0} - Nb tiers sélectionnées : {1}", 0, 0)
        Else
            Me.StatusSetInfo(FormIcons.Information, "Nb tiers : {0} - Nb tiers sélectionnées : {1}", dBindTiers.Count, _Tiers.NombreTotalSelectionne)
        End If

        ' Mise à jour de la taille du multiselect
        Me.MultiSel_Liste.LinkedElementsCount = dBindTiers.Count

        ' Mise à jour des contrôles tu formulaire
        ' #######################################
        Me.btnCreerCommandes.Enabled = (_Tiers IsNot Nothing) AndAlso (_Tiers.NombreTotalSelectionne > 0) And (dBindArticles.Count > 0)
        Me.btnSupprimerArticle.Enabled = (dBindArticles.Current IsNot Nothing)
        Me.btnSupprimerTiers.Enabled = (Me.dBindTiers.Current IsNot Nothing)

        ' Interface 2
        Me.btnLoadTiers.Enabled = (Me.ctlOpenFile.FichierIsValid) And Not String.IsNullOrEmpty(Me.txtNomFeuille.Text)

    End Sub

#End Region

    ''' <summary>
    ''' Clears the article entry fields after an article is added. Without them cleared, the next
    ''' click would add the same article again.
    ''' </summary>
    Private Sub ResetArticle()
        Me.txtQuantiteArticle.Value = 0
        Me.cmbTarifsArticle.SelectFirstItem()
        Me.txtCommentaireArticle.Text = String.Empty

    End Sub

    Private Sub LoadCombos()
        ' On initialise le combo pour la modalité
        Dim items As GallaTor.UI.Specialized.RefDiversComboItemCollection = New GallaTor.UI.Specialized.RefDiversComboItemCollection
        ' Only the codes F and P are loaded from the FATYFA reference list.
        Dim typesFact As List(Of String) = New List(Of String)(New String() {"F", "P"})

        For Each rd As RefFacturationDivers In RefFacturationDiversCollection.Load("FATYFA", typesFact)
            items.Add(rd)
        Next
        Me.cmbTypeFacture.Initialize(items)

        Me.LoadPrestations()
        Me.LoadTarifs()
    End Sub

    Private Sub LoadPrestations()

        ' Si l'organisme n'a pas été sélectionné, on abandonne
        If (Me.ctlOrganisme.Organisme Is Nothing) Or (Me.txtDateValeur.Value = Nothing) Then
            Me.cmbPrestations.Clear()
            Return
        End If

        ' On initialise la nouvelle liste
        Dim items As IntegerComboItemCollection = New IntegerComboItemCollection
        ' On charge la liste spécifique
        For Each ref As Objets.Prestation In Objets.PrestationCollection.Load(Me.ctlOrganisme.Organisme, Me.txtDateValeur.Value)
            items.Add(ref.IdPrestation, ref.LibellePrestation, ref)
        Next

        ' On réinitialise le contrôle
        Me.cmbPrestations.Initialize(items)

    End Sub

    Private Sub LoadTarifs()

        If (Me.ctlOrganisme.Organisme Is Nothing) Or (Me.txtDateValeur.Value = Nothing) Then
            Me.cmbTarifsArticle.Clear()
        Else

            ' On initialise la nouvelle liste
            Dim items As IntegerComboItemCollection = New IntegerComboItemCollection
            ' On charge la liste spécifique
            For Each ref As TarifArticle In TarifArticleCollection.Load(Me.txtDateValeur.Value, Me.ctlOrganisme.Organisme, GallaTor.Objets.Core.TriState.UseDefault)
                items.Add(ref.IdTarifArticle, ref.Libelle, ref)
            Next

            ' On réinitialise le contrôle
            Me.cmbTarifsArticle.Initialize(items)
        End If

        ' On efface la liste des articles
        Me.EffacerArticles()

    End Sub

    ''' <summary>
    ''' Returns False for Nothing or for a tiers already in the list, and shows a message only in
    ''' the duplicate case.
    ''' </summary>
    Private Function AddTiers(ByVal ti As Tiers) As Boolean

        If (ti Is Nothing) Then
            Return False
        End If

        ' On va vérifier que ce tiers n'existe pas encore
        For Each elt As Tiers In _Tiers
            ' Duplicates are detected by tiers number, so a separately loaded Tiers with the same
            ' number is matched.
            If Object.Equals(elt.NumeroTiers, ti.NumeroTiers) Then
                UserMessage.MessageCritical("Tiers déjà sélectionné", "Le tiers '{0}' est déjà présent dans la liste.", ti.FormattedNumeroTiers)
                Return False
            End If
        Next

        _Tiers.Add(ti)
        Return True

    End Function

    Private Sub EffacerArticles()

        ' On initialise la nouvette liste
        Me.dBindArticles.DataSource = GetType(CdeArticle)
        _Articles = CdeArticleCollection.NewInstance
        Me.dBindArticles.DataSource = _Articles
        Me.dBindArticles.ResetBindings(False)
        Me.CompteElements()

    End Sub

    Private Sub EffacerTiers()

        ' On initialise la nouveine liste
        Me.dBindTiers.DataSource = GetType(Tiers)
        _Tiers = TiersCollection.NewInstance
        Me.dBindTiers.DataSource = _Tiers
        Me.dBindTiers.ResetBindings(False)

        Me.CompteElements()

    End Sub
    Private Sub ctlOrganisme_OrganismeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlOrganisme.OrganismeChanged
        Me.LoadPrestations()            ' Evènement déclenché que si le nouvel organisme est différent de celui courant
        Me.LoadTarifs()
    End Sub

    Private Sub txtDateValeur_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDateValeur.ValueChanged
        Me.LoadPrestations()
        Me.LoadTarifs()

        ' Nothing here is Date.MinValue. The year follows the value date only when a real date is
        ' set.
        If (Me.txtDateValeur.Value <> Nothing) Then
            Me.ctlAnnee.Annee = New Annee(Me.txtDateValeur.Value)
        End If

    End Sub

    Private Sub dBindArticles_ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs) Handles dBindArticles.ListChanged
        Me.CompteElements()
    End Sub

    Private Sub dBindTiers_ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs) Handles dBindTiers.ListChanged
        Me.CompteElements()
    End Sub

    Private Sub ctlOpenFile_FileChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlOpenFile.FileChanged
        Me.CompteElements()
    End Sub

    Private Sub txtNomFeuille_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNomFeuille.TextChanged
        Me.CompteElements()
    End Sub

    Private Sub picInfoFicher_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picInfoFicher.Click
        Using f As InfoImportTiers = New InfoImportTiers()
            f.ShowDialog(Me)
        End Using
    End Sub

    ''' <summary>
    ''' Only the status text changes during the file search. The base behaviour is kept.
    ''' </summary>
    Protected Overrides Sub BeginExecQueryAction(ByVal e As GallaTor.Data.BeginExecQueryEventArgs)
        MyBase.BeginExecQueryAction(e)
        Me.StatusSetInfo(FormIcons.Loupe, "Recherche des tiers dans le fichier ...")
    End Sub

    Protected Overrides Sub BeginLoadDataAction(ByVal e As GallaTor.Data.BeginLoadDataEventArgs)
        MyBase.BeginLoadDataAction(e)
        Me.StatusSetInfo(FormIcons.Import, "Chargement des tiers du fichier ...")
    End Sub

End Class
End Namespace
