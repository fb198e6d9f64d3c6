' Runs a dialog that creates, edits or closes direct-debit authorisations for one holder, with one
' candidate entry for each service category. A single model authorisation is bound to the input
' controls. Each change to it is copied onto the entries ticked in the grid: MajAutorisations does
' the copying, and HandlePropertyChanged and HandleSelectedChanged trigger it. ReloadAutorisations
' rebuilds the grid from the database according to the opening mode, and Reload throws away edits
' by going back to a snapshot of the model. Save keeps only the entries that are both changed and
' ticked, validates them, saves them as one collection, raises AdhesionPrelAutoUpdated for each
' saved entity and closes the form.
Imports GallaTor
Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports GallaTor.UI
Imports GallaTor.UI.Core
Imports GallaTor.UI.Specialized
Imports GallaTor.Tools.Core
Imports Lordaren.Facturation.Objets
Imports Lordaren.InterServices.Objets

Namespace Forms.CompteTiers
Friend Class SaisieMasseAdhPrelAuto
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

#Region " Private fields "

    ''' <summary>
    ''' Opening mode, fixed by the constructor. It decides which entries are listed, what is
    ''' pre-ticked, which fields are shown and how the model is copied onto the entries.
    ''' </summary>
    Private ReadOnly _Mode As AdhPrelGroupMode
    Private ReadOnly _Categories As CategoriePrestationCollection
    ''' <summary>
    ''' Entries currently shown in the grid. ReloadAutorisations replaces this collection each time
    ''' it runs, after detaching HandleSelectedChanged from the old entries.
    ''' </summary>
    Private _Autorisations As AdhesionPrelAutoCollection
    ''' <summary>
    ''' Working model bound to the input controls. Reload replaces it with a fresh copy of
    ''' _InitModele, so its PropertyChanged handler has to be moved to the new object each time.
    ''' </summary>
    Private _ModeleAutorisation As AdhesionPrelAuto
    ''' <summary>
    ''' Snapshot of the model taken after the opening adjustments. It is never edited directly, so
    ''' Reload can always return to it.
    ''' </summary>
    Private ReadOnly _InitModele As AdhesionPrelAuto
    ''' <summary>
    ''' Start date last used as MinDate for the closing-date and end-date pickers. It is compared
    ''' with the model's start date to detect a change.
    ''' </summary>
    Private _CurrentDtDebutAutorisation As Date
    ''' <summary>
    ''' Event arguments collected by HandleDataSaved during a save. They are raised only once the
    ''' whole save has succeeded. HandleDataSaveError sets this to Nothing.
    ''' </summary>
    Private _Events As List(Of AdhesionPrelAutoUpdatedEventArgs)
    Private ReadOnly _IsLoaded As Boolean = False

    Public Event AdhesionPrelAutoUpdated As EventHandler(Of AdhesionPrelAutoUpdatedEventArgs)

    Private Sub OnAdhesionPrelAutoUpdated(ByVal e As AdhesionPrelAutoUpdatedEventArgs)
        RaiseEvent AdhesionPrelAutoUpdated(Me, e)
    End Sub

#End Region

#Region " Constructeur "

    Public Sub New(ByVal orga As Organisme, ByVal ti As Tiers, ByVal mode As AdhPrelGroupMode)
        Me.New(orga, ti, Nothing, mode)
    End Sub

    Public Sub New(ByVal modele As AdhesionPrelAuto, ByVal mode As AdhPrelGroupMode)
        Me.New(Nothing, Nothing, modele, mode)
    End Sub

    ''' <summary>
    ''' Only two argument combinations are accepted. One is a model alone, with CreationSurModele,
    ''' ModificationGroupe or ClotureGroupe. The other is an organisation plus a holder with no
    ''' model, with Creation only. Anything else throws InvalidOperationException before any data is
    ''' loaded.
    ''' </summary>
    Private Sub New(ByVal orga As Organisme, ByVal ti As Tiers, ByVal modele As AdhesionPrelAuto, ByVal mode As AdhPrelGroupMode)
        MyBase.New()
        Me.InitializeComponent()
        If orga Is Nothing And ti Is Nothing And Not modele Is Nothing Then
            ' Works on a copy so that edits made in the form do not change the caller's object.
            Me._ModeleAutorisation = modele.Copy()
            ' Paramètres possibles en ouverture par modèle
            Select Case mode
                Case AdhPrelGroupMode.CreationSurModele, AdhPrelGroupMode.ModificationGroupe, AdhPrelGroupMode.ClotureGroupe
                    ' Paramètre retenus pour la poursuite du traitement
                Case Else
                    Throw New InvalidOperationException("Les paramètres d'ouverture de <{0}(<args>)> ne sont pas conformes.".ToFormatInvariant(Me.Name))
            End Select
        ElseIf Not orga Is Nothing And Not ti Is Nothing And modele Is Nothing Then
            ' Builds a blank model for the given holder whose start date is the current moment.
            ' That date also becomes the lower bound of the date pickers.
            Me._ModeleAutorisation = New AdhesionPrelAuto(orga)
            With Me._ModeleAutorisation
                .NumeroTiers = ti.NumeroTiers
                .DateDebutAutorisation = Date.Now
            End With
            ' Paramètres possibles en ouverture par service et tiers
            Select Case mode
                Case AdhPrelGroupMode.Creation
                    ' Paramètre retenu pour la poursuite du traitement
                Case Else
                    Throw New InvalidOperationException("Les paramètres d'ouverture de <{0}(<args>)> ne sont pas conformes.".ToFormatInvariant(Me.Name))
            End Select
        Else
            Throw New InvalidOperationException("Les paramètres d'ouverture de <{0}(<args>)> ne sont pas conformes.".ToFormatInvariant(Me.Name))
        End If
        ' Contrôle des paramètres d'ouverture
        If mode = AdhPrelGroupMode.NonDefini Then Throw New InvalidOperationException("Les paramètres d'ouverture de <{0}(<args>)> ne sont pas conformes.".ToFormatInvariant(Me.Name))

        ' Affectation des paramètres d'ouverture aux variables
        Me._Mode = mode

        ' Init du modèle : réinitialisation des valeurs
        Me._InitModele = Me._ModeleAutorisation.Copy()
        ' Only CreationSurModele changes the snapshot: it clears Observations, so comments are not
        ' carried over from the source model. The other modes keep the model as it was received.
        Select Case Me._Mode
            Case AdhPrelGroupMode.CreationSurModele
                Me._InitModele.Observations = String.Empty
            Case AdhPrelGroupMode.NonDefini
            Case AdhPrelGroupMode.Creation
            Case AdhPrelGroupMode.ModificationGroupe
            Case AdhPrelGroupMode.ClotureGroupe
        End Select
        ' The working model is a second copy, so edits never reach _InitModele.
        Me._ModeleAutorisation = Me._InitModele.Copy

        ' Init des contrôles
        AddHandler Me._ModeleAutorisation.PropertyChanged, AddressOf Me.HandlePropertyChanged
        ' Both pickers start with the model's start date as their minimum, so neither a closing
        ' date nor an end date can be entered before the authorisation begins.
        Me._CurrentDtDebutAutorisation = Me._ModeleAutorisation.DateDebutAutorisation
        Me.txtDtCloture.MinDate = Me._CurrentDtDebutAutorisation
        Me.DtPick_DtFinAut.MinDate = Me._CurrentDtDebutAutorisation
        Me.dBindModeleAutorisation.DataSource = Me._ModeleAutorisation
        ' The categories are read once here. Each later rebuild of the grid offers one candidate
        ' entry for each of these categories.
        Me._Categories = CategoriePrestationCollection.Load(Me._ModeleAutorisation.Organisme, True)
        ' Must run before ReloadAutorisations, which reads _ModeleAutorisation.Tiers.NumeroTiers
        ' and so needs a holder.
        Me.LoadDetenteurs()
        Me.ReloadAutorisations()

        Me._IsLoaded = True
    End Sub

#End Region

#Region " Evénements Controles "

    ''' <summary>
    ''' Copies the holder chosen in the combo onto the model. EndEdit commits pending edits of the
    ''' model binding only once the form is visible, which avoids committing during initialisation.
    ''' </summary>
    Private Sub cmbDetenteur_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbDetenteur.ValueChanged
        Dim ti As Tiers = cmbDetenteur.SelectedModel
        Me._ModeleAutorisation.NumeroTiers = ti.NumeroTiers

        If Me.Visible = True Then Me.dBindModeleAutorisation.EndEdit()
    End Sub

    ''' <summary>
    ''' A checkbox cell normally stays in edit mode until focus leaves it. Committing on the
    ''' dirty-state change updates the entry's Selected value on the click itself, so the counts and
    ''' the button states follow straight away.
    ''' </summary>
    Private Sub dGridAutorisations_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles dGridAutorisations.CurrentCellDirtyStateChanged
        If TypeOf CType(sender, DataGridView).CurrentCell Is DataGridViewCheckBoxCell Then
            Me.dGridAutorisations.CommitEdit(DataGridViewDataErrorContexts.Commit)
            Me.CompteElements()
            Me.dBindAutorisations.ResetCurrentItem()
        End If
    End Sub

    ''' <summary>
    ''' If the user answers Yes, Save is called and the form stays open unless the save succeeds,
    ''' because Save closes the form itself. Any other answer reloads the snapshot to drop pending
    ''' edits, then closes.
    ''' </summary>
    Private Sub btnFermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFermer.Click
        Select Case Me.CheckSaveState
            Case UserMessageResponse.Yes
                Me.Save()
                Exit Sub
            Case Else : Me.Reload()
        End Select

        Me.Close()
    End Sub

    Private Sub Btn_Annuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Annuler.Click
        Me.CursorSetHourglass()
        Me.Reload()
        Me.CursorSetDefaut()
    End Sub

    Private Sub Btn_Enregistrer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Enregistrer.Click
        Me.CursorSetHourglass()
        Me.Save()
        Me.CursorSetDefaut()
    End Sub

    ''' <summary>
    ''' The select-all and select-none links change every entry's Selected value, then refresh the
    ''' counts and the buttons.
    ''' </summary>
    Private Sub multiSel_SelectAll(ByVal sender As Object, ByVal e As EventArgs) Handles multiSel.SelectAll
        Me._Autorisations.SelectAll()
        Me.CompteElements()
    End Sub

    Private Sub multiSel_SelectNone(ByVal sender As Object, ByVal e As EventArgs) Handles multiSel.SelectNone
        Me._Autorisations.SelectNone()
        Me.CompteElements()
    End Sub

    ''' <summary>
    ''' Cancel and Save are enabled only when at least one entry is ticked. For example, 5 entries
    ''' with 2 ticked show "5 - 2" and both buttons are enabled. With 0 ticked both are disabled,
    ''' and so are they with no entries at all.
    ''' </summary>
    Protected Overrides Sub OnCompteElements(ByVal e As System.EventArgs)
        MyBase.OnCompteElements(e)

        If Me._Autorisations Is Nothing OrElse Me._Autorisations.Count = 0 Then
            Me.StatusSetInfo(FormIcons.Information, "Nb types d'autorisation : {0} - Nb types d'autorisation sélectionnées : {1}", 0, 0)
            Me.Btn_Annuler.Enabled = False
            Me.Btn_Enregistrer.Enabled = False
        Else
            Me.StatusSetInfo(FormIcons.Information, "Nb types d'autorisation : {0} - Nb types d'autorisation sélectionnées : {1}", Me._Autorisations.Count, Me._Autorisations.NombreTotalSelectionne)
            Me.Btn_Annuler.Enabled = Me._Autorisations.NombreTotalSelectionne > 0
            Me.Btn_Enregistrer.Enabled = Me._Autorisations.NombreTotalSelectionne > 0
        End If

        Me.multiSel.LinkedElementsCount = Me.dBindAutorisations.Count
    End Sub

#End Region

#Region " Private methods "

    ''' <summary>
    ''' Fills the holder combo. For a holder whose number is of type Cheptel, every holder sharing
    ''' that number is listed, most recent activity start first. Any other holder is listed alone.
    ''' Without a holder the combo is cleared.
    ''' </summary>
    Private Sub LoadDetenteurs()
        Dim detenteur As Tiers = Me._ModeleAutorisation.Tiers

        If Not detenteur Is Nothing Then
            Dim detenteurs As TiersCollection
            Dim detenteurItems As StringComboItemCollection

            If detenteur.NumeroTiers.TypeTiers = TypeTiersEnum.Cheptel Then
                ' Chargement des tiers
                Dim listeDetenteurs = From t As Tiers In TiersCollection.LoadNumTiers(detenteur.NumeroTiers)
                                Select t
                                Order By t.DateDebutActivite Descending

                ' An empty query result gives an empty collection instead of building one from no
                ' items.
                detenteurs = If(Not listeDetenteurs.Any _
                              , TiersCollection.NewInstance _
                              , TiersCollection.NewInstance(listeDetenteurs)
                              )
            Else
                detenteurs = TiersCollection.NewInstance
                detenteurs.Add(detenteur)
            End If

            ' Remplissage de la liste déroulante des utilisateurs
            detenteurItems = New StringComboItemCollection()
            For Each det As Tiers In detenteurs
                ' Items are keyed by TiersUniqueId, and each item carries the holder object, which
                ' cmbDetenteur_ValueChanged reads back through SelectedModel.
                detenteurItems.Add(det.TiersUniqueId _
                           , det.LibelleTiersComplet _
                           , det)
            Next

            ' Chargement du controle avec la liste
            Me.cmbDetenteur.Initialize(detenteurItems)
        Else
            Me.cmbDetenteur.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Moves the pickers' minimum date only when the model's start date has really changed, then
    ''' records it as the current one.
    ''' </summary>
    Private Sub MajDtDebut()
        If Me._ModeleAutorisation.DateDebutAutorisation <> Me._CurrentDtDebutAutorisation Then
            Me.txtDtCloture.MinDate = Me._ModeleAutorisation.DateDebutAutorisation
            Me.DtPick_DtFinAut.MinDate = Me._ModeleAutorisation.DateDebutAutorisation
            Me._CurrentDtDebutAutorisation = Me._ModeleAutorisation.DateDebutAutorisation
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the grid with one candidate for each category, then filters and pre-ticks the
    ''' candidates according to the mode.
    ''' </summary>
    Private Sub ReloadAutorisations()
        Me.MajDtDebut()

        Dim detenteur As Tiers = Me._ModeleAutorisation.Tiers
        Dim mode As AdhPrelGroupMode = Me._Mode
        ' The creation modes look up the authorisation in force at the current moment. The other
        ' modes look it up at the model's start date.
        Dim dtAdhesion As Date = If(mode = AdhPrelGroupMode.Creation _
                   OrElse mode = AdhPrelGroupMode.CreationSurModele _
                   , Date.Now _
                   , Me._ModeleAutorisation.DateDebutAutorisation
                   )

        ' Init de toutes les adhésions possibles
        '----------------------------------------------------------------------
        If Not Me._Autorisations Is Nothing AndAlso Me._Autorisations.Count > 0 Then
            ' Old entries are detached before being dropped, so they no longer call
            ' HandleSelectedChanged once they are out of the grid.
            For Each adh As AdhesionPrelAuto In Me._Autorisations
                RemoveHandler adh.SelectedChanged, AddressOf Me.HandleSelectedChanged
            Next
        End If
        Me._Autorisations = AdhesionPrelAutoCollection.NewInstance

        For Each cat As CategoriePrestation In Me._Categories
            ' Chargement ou préconfiguration des adhésions existantes
            Dim modelAdh As New AdhesionPrelAuto(Me._ModeleAutorisation.Organisme, cat, detenteur.NumeroTiers)
            Dim loadAdh As AdhesionPrelAuto = AdhesionPrelAuto.Load(detenteur.NumeroTiers, cat, dtAdhesion)

            ' Init de l'affichage 
            Dim adh As AdhesionPrelAuto
            If loadAdh Is Nothing Then
                adh = modelAdh
            Else
                ' The stored authorisation with the model's own id is flagged as the model. Its
                ' selection then defaults to ticked, unless the mode below overrides that.
                If loadAdh.IdAdhesion = Me._ModeleAutorisation.IdAdhesion Then loadAdh.IsModele = True
                adh = loadAdh
            End If

            ' Gestion spécifique suivant le mode choisi pour l'init de l'affichage
            adh.Selected = adh.IsModele
            Dim add As Boolean = True
            ' Creation and CreationSurModele list only categories with a stored authorisation,
            ' unticked. An inactive one is replaced by a new entry: a blank one in Creation, or
            ' one built from the model in CreationSurModele. ModificationGroupe lists the stored
            ' entries of the model's group, ticked. ClotureGroupe lists the active stored entries,
            ' ticked.
            Select Case Me._Mode
                Case AdhPrelGroupMode.Creation
                    adh.Selected = False
                    If adh.DataState <> DataState.Existing Then
                        ' Cas d'un type  d'adhésion sans demande d'autorisation
                        add = False
                    ElseIf Not adh.EstActif Then
                        ' Cas d'un type d'adhésion où la demande d'autorisation a été clôturée
                        adh = modelAdh
                    End If
                Case AdhPrelGroupMode.CreationSurModele
                    adh.Selected = False
                    If adh.DataState <> DataState.Existing Then
                        ' Cas d'un type  d'adhésion sans demande d'autorisation
                        add = False
                    ElseIf Not adh.EstActif Then
                        ' Cas d'un type d'adhésion où la demande d'autorisation a été clôturée
                        adh = New AdhesionPrelAuto(Me._ModeleAutorisation, cat)
                    End If
                Case AdhPrelGroupMode.ModificationGroupe
                    adh.Selected = True
                    If adh.DataState <> DataState.Existing Then
                        add = False
                    ElseIf Not adh.IsSameGroupe(Me._ModeleAutorisation) Then
                        ' Cas d'un type  d'adhésion qui n'appartient pas au groupe à modifier
                        add = False
                    End If
                Case AdhPrelGroupMode.ClotureGroupe
                    adh.Selected = True
                    If adh.DataState <> DataState.Existing Then
                        add = False
                    ElseIf Not adh.EstActif Then
                        ' Cas d'un type d'adhésion où la demande d'autorisation a été clôturée
                        add = False
                    End If
                ' Not reachable, because the constructor rejects NonDefini.
                Case AdhPrelGroupMode.NonDefini
            End Select
            If add Then
                AddHandler adh.SelectedChanged, AddressOf Me.HandleSelectedChanged
                Me._Autorisations.Add(adh)
            End If
        Next
        Me.dBindAutorisations.DataSource = Me._Autorisations

        Me.MajAffiche()
    End Sub

    ''' <summary>
    ''' Copies the model onto each entry according to the mode. Unticked entries are reset, so
    ''' untick undoes any earlier copy. In the creation modes they are reset by clearing their data.
    ''' In ModificationGroupe and ClotureGroupe they are reset by reloading them.
    ''' </summary>
    Private Sub MajAutorisations()
        If Not Me._Autorisations Is Nothing AndAlso Me._Autorisations.Count <> 0 Then
            For Each adh As AdhesionPrelAuto In Me._Autorisations
                Select Case Me._Mode
                    Case AdhPrelGroupMode.Creation, AdhPrelGroupMode.CreationSurModele
                        If adh.Selected Then
                            adh.SetDataFromModele(Me._ModeleAutorisation)
                        Else
                            adh.ClearData()
                        End If
                    Case AdhPrelGroupMode.ModificationGroupe
                        If adh.Selected Then
                            adh.SetDataFromModele(Me._ModeleAutorisation)
                        Else
                            adh.Reload()
                        End If
                    Case AdhPrelGroupMode.ClotureGroupe
                        If adh.Selected Then
                            ' Clôture uniquement les autorisations actives
                            adh.DateFinAutorisation = Me._ModeleAutorisation.DateFinAutorisation
                            ' Sauvegarde les observations qu'à la sauvegarde du formulaire
                            If Not String.IsNullOrEmpty(Me._ModeleAutorisation.Observations) Then adh.Observations = Me._ModeleAutorisation.Observations
                        Else
                            adh.Reload()
                        End If
                    Case AdhPrelGroupMode.NonDefini
                End Select
            Next
        End If
    End Sub

    ''' <summary>
    ''' In ClotureGroupe the bank details and the start and end pickers are hidden, only the closing
    ''' date and the observations can be edited, and the holder is locked. The other modes show the
    ''' bank and date fields and keep the IBAN box read-only.
    ''' </summary>
    Private Sub MajAffiche()
        Select Case Me._Mode
            Case AdhPrelGroupMode.Creation, AdhPrelGroupMode.CreationSurModele, AdhPrelGroupMode.ModificationGroupe
                Me.CtlRib_Rib.Visible = True
                Me.txtIBAN.Visible = True
                Me.txtBIC.Visible = True
                Me.DtPick_DtDebAut.Visible = True
                Me.DtPick_DtFinAut.Visible = True
                Me.txtDtCloture.Visible = False
                Me.cmbDetenteur.ListeEnabled = True
                Me.CtlRib_Rib.Enabled = True
                Me.txtIBAN.TextEnabled = False
                Me.txtBIC.TextEnabled = True
                Me.CtlRib_Rib.Enabled = True
                Me.DtPick_DtDebAut.DateEnabled = True
                Me.DtPick_DtFinAut.DateEnabled = True
                Me.Txt_Observations.TextEnabled = True
            Case AdhPrelGroupMode.ClotureGroupe
                Me.CtlRib_Rib.Visible = False
                Me.txtIBAN.Visible = False
                Me.txtBIC.Visible = False
                Me.DtPick_DtDebAut.Visible = False
                Me.DtPick_DtFinAut.Visible = False
                Me.txtDtCloture.Visible = True
                Me.cmbDetenteur.ListeEnabled = False
                Me.txtDtCloture.DateEnabled = True
                Me.Txt_Observations.TextEnabled = True
            Case AdhPrelGroupMode.NonDefini
        End Select
    End Sub

    ''' <summary>
    ''' Discards all edits. The handler is moved from the old model to a fresh copy of the snapshot,
    ''' and the grid is rebuilt.
    ''' </summary>
    Private Sub Reload()
        Me.CursorSetHourglass()
        ' Reinit du modèle
        RemoveHandler Me._ModeleAutorisation.PropertyChanged, AddressOf Me.HandlePropertyChanged
        Me._ModeleAutorisation = Me._InitModele.Copy
        AddHandler Me._ModeleAutorisation.PropertyChanged, AddressOf Me.HandlePropertyChanged
        ' Refresh des autorisations
        Me.ReloadAutorisations()
        ' Reinit de l'affichage
        Me.dBindModeleAutorisation.ResetCurrentItem()
        Me.CursorSetDefaut()
    End Sub

#End Region

#Region " Save "

    Private Function GiveDirtyItems() As AdhesionPrelAutoCollection
        ' An empty grid gives an empty collection.
        If Me._Autorisations Is Nothing Or Me._Autorisations.Count = 0 Then
            Return AdhesionPrelAutoCollection.NewInstance
        Else
            ' Only entries that are both changed and ticked are saved. A changed but unticked
            ' entry is left out.
            Dim qDirty = From adh As AdhesionPrelAuto In Me._Autorisations.ChangedItems
                        Where adh.Selected
                        Select adh

            Dim col = AdhesionPrelAutoCollection.NewInstance
            col.Fill(False, False, qDirty)

            Return col
        End If
    End Function

    ''' <summary>
    ''' Any entry that fails Validate stops the save and jumps to Fin, with nothing written and the
    ''' form left open. With nothing to save, only the display is refreshed.
    ''' </summary>
    Private Sub Save()
        Me.CursorSetHourglass()
        Dim col As AdhesionPrelAutoCollection = Me.GiveDirtyItems()

        If col.Count <> 0 Then
            For Each ad In col
                If Not ad.Validate Then GoTo Fin
            Next
            For Each ad In col
                If Not ad.Validate Then GoTo Fin
            Next

            ' A new list for this save. The save handlers are attached only while SaveToDatabase
            ' runs, so saves made elsewhere on these entities do not add to it.
            Me._Events = New List(Of AdhesionPrelAutoUpdatedEventArgs)
            AddHandler col.DataSaved, AddressOf Me.HandleDataSaved
            AddHandler col.DataSaveError, AddressOf Me.HandleDataSaveError
            Dim Result As Boolean = col.SaveToDatabase()
            RemoveHandler col.DataSaved, AddressOf Me.HandleDataSaved
            RemoveHandler col.DataSaveError, AddressOf Me.HandleDataSaveError

            ' Listeners are notified only after the whole collection has saved. Each saved entity
            ' is detached from HandleSelectedChanged first, then the form closes.
            If Result Then
                For Each e In Me._Events
                    RemoveHandler CType(e.CurrentAdhesionPrelAuto, BaseEntity).SelectedChanged, AddressOf Me.HandleSelectedChanged
                    Me.OnAdhesionPrelAutoUpdated(e)
                Next

                Me.CursorSetDefaut()
                Me.Close()
                Exit Sub
            End If
        End If

' Reached after a validation failure, a failed save or an empty change set. The form stays open
' with its current entries.
Fin:
        Me.MajAffiche()
        Me.CursorSetDefaut()
    End Sub

    ''' <summary>
    ''' No is returned without asking when nothing needs saving. Otherwise the user is asked whether
    ''' to save before going on.
    ''' </summary>
    Private Function CheckSaveState() As UserMessageResponse
        Dim col As AdhesionPrelAutoCollection = Me.GiveDirtyItems()
        If col.Count = 0 Then
            Return UserMessageResponse.No
        Else
            Return UserMessage.MessageQuestion(MessageQuestionType.YesNo _
                                               , "Valider les modifications ?" _
                                               , "Ces autorisations de prélèvement ont été modififiées. Voulez-vous enregistrer ces modifications avant de poursuivre ?" _
                                               )
        End If
    End Function

#End Region

#Region " Event Handlers "

    ''' <summary>
    ''' Ignored until the base form reports Loaded, so the setup steps in the constructor do not
    ''' trigger it. A new start date rebuilds the grid, because the lookup date and the picker
    ''' bounds depend on it. ModificationGroupe never rebuilds: it only moves the picker bounds and
    ''' copies the model onto the entries again.
    ''' </summary>
    Private Sub HandlePropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs)
        If MyBase.Loaded Then
            If Me._CurrentDtDebutAutorisation <> Me._ModeleAutorisation.DateDebutAutorisation _
                        And Me._Mode <> AdhPrelGroupMode.ModificationGroupe Then
                Me.ReloadAutorisations()
            Else
                Me.MajDtDebut()
                Me.MajAutorisations()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Ticking or unticking an entry copies the model onto it again, or resets it, through
    ''' MajAutorisations.
    ''' </summary>
    Private Sub HandleSelectedChanged(ByVal sender As Object, ByVal e As EventArgs)
        If MyBase.Loaded Then
            Me.MajAutorisations()
        End If
    End Sub

    Private Sub HandleDataSaved(ByVal sender As Object, ByVal e As UpdatableDataEntityEventArgs)
        Dim adh As AdhesionPrelAuto = e.Entity

        ' Maps each save action onto the matching event action. NoAction records nothing, so no
        ' event is raised for that entity.
        Select Case e.SaveAction
            Case SaveAction.Insert
                ' Génère un evènement
                Me._Events.Add(New AdhesionPrelAutoUpdatedEventArgs(adh, ActionRealiseSurObjet.Insert))
            Case SaveAction.Update
                ' Génère un evènement
                Me._Events.Add(New AdhesionPrelAutoUpdatedEventArgs(adh, ActionRealiseSurObjet.Update))
            Case SaveAction.Delete
                ' Génère un evènement
                Me._Events.Add(New AdhesionPrelAutoUpdatedEventArgs(adh, ActionRealiseSurObjet.Delete))
            Case SaveAction.NoAction

        End Select
    End Sub

    ''' <summary>
    ''' Discards the events collected so far for this save.
    ''' </summary>
    Private Sub HandleDataSaveError(ByVal sender As Object, ByVal e As UpdatableDataEntityEventArgs)
        Me._Events = Nothing
    End Sub

#End Region

End Class
End Namespace
