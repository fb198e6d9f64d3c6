' A WinForms dialog edits a working copy of one automatic direct-debit authorization for a tiers,
' in add or update mode. The constructor copies the authorization, fills the category and holder
' combos, binds the copy and sets the display and button state. Data state changes on the copy
' re-evaluate the buttons. Save can end the other active authorizations the day before the new
' start date, persists them with the copy, raises the update event for each saved item and closes
' the form. Cancel and closing without saving reload the copy.
Imports System.ComponentModel
Imports Lordaren.Facturation.Objets
Imports Lordaren.InterServices.Objets
Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports GallaTor.UI.Core
Imports GallaTor.UI.Specialized

Namespace Forms.CompteTiers
Public NotInheritable Class MajAdhPrelAuto

#Region " Déclarations "

    Private _Mode As ModeMajObjet
    ''' <summary>
    ''' Working copy made in the constructor, so edits do not touch the caller's instance. The
    ''' caller learns of changes through AdhesionPrelAutoUpdated.
    ''' </summary>
    Private ReadOnly _AdhPrelAuto As AdhesionPrelAuto
    Private _ColCatPrest As CategoriePrestationCollection
    Private _ColDetenteurs As Lordaren.InterServices.Objets.TiersCollection
    Private ReadOnly _CurrentTiers As Lordaren.InterServices.Objets.Tiers
    ''' <summary>
    ''' Stays Nothing when the caller passes Nothing or an empty collection, so Save only asks about
    ''' ending other authorizations when there is at least one.
    ''' </summary>
    Private ReadOnly _ActiveAdhesionPrelAuto As AdhesionPrelAutoCollection
    ''' <summary>
    ''' Assigned once, at the end of the constructor. Until then cmbCatPrest_ValueChanged ignores
    ''' the value changes caused by filling the combo.
    ''' </summary>
    Private ReadOnly _IsLoaded As Boolean = False

#End Region

#Region " Events "

    ''' <summary>
    ''' Raised with Abandon after Cancel, and once per saved authorization after a successful Save.
    ''' </summary>
    Public Event AdhesionPrelAutoUpdated As EventHandler(Of AdhesionPrelAutoUpdatedEventArgs)

    Private Sub OnAdhesionPrelAutoUpdated(ByVal e As AdhesionPrelAutoUpdatedEventArgs)

        RaiseEvent AdhesionPrelAutoUpdated(Me, e)
    End Sub

#End Region

#Region " Constructeur "

    Public Sub New(ByVal adh As AdhesionPrelAuto, ByVal currentTiers As Lordaren.InterServices.Objets.Tiers, ByVal mode As ModeMajObjet, ByVal activeAdhesionPrelAuto As AdhesionPrelAutoCollection)

        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        If adh Is Nothing Then Throw New ArgumentNullException("adh")
        If currentTiers Is Nothing Then Throw New ArgumentNullException("currentTiers")

        _AdhPrelAuto = adh.Copy
        _Mode = mode
        _CurrentTiers = currentTiers
        _ActiveAdhesionPrelAuto = If(activeAdhesionPrelAuto Is Nothing OrElse activeAdhesionPrelAuto.Count = 0, Nothing, activeAdhesionPrelAuto)
        _ColCatPrest = CategoriePrestationCollection.NewInstance
        _ColDetenteurs = Lordaren.InterServices.Objets.TiersCollection.NewInstance

        ' Every data state change on the copy re-evaluates the Save and Cancel buttons through
        ' MajButtons.
        AddHandler _AdhPrelAuto.DataStateChanged, AddressOf _AdhPrelAuto_DataStateChanged

        ' The combos are filled before the copy is bound, while _IsLoaded is still False, so their
        ' initial selection does not overwrite the copy's category.
        LoadCombos()

        dBindAdhPrelAuto.DataSource = _AdhPrelAuto

        MajAffiche()

        MajButtons()
        _IsLoaded = True
    End Sub

#End Region

#Region " Contrôles "

    Private Sub btnFermer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnFermer.Click

        ' CheckSaveState returns None when nothing is dirty or the user may not save, which leads
        ' to reload and close. On Yes the form closes only if Save succeeds; a failed save leaves
        ' it open.
        If Me.CheckSaveState = UserMessageResponse.Yes Then
            ' Validation des changements
            Me.Save()
        Else
            ' Abandon des changements
            Me.Reload()
            Me.Close()
        End If
    End Sub

    Private Sub Btn_Annuler_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_Annuler.Click

        Me.CursorSetHourglass()

        Me.Reload()

        ' The form stays open after Cancel; the event carries the reloaded copy.
        Me.OnAdhesionPrelAutoUpdated(New AdhesionPrelAutoUpdatedEventArgs(_AdhPrelAuto, ActionRealiseSurObjet.Abandon))

        Me.CursorSetDefaut()
    End Sub

    Private Sub Btn_Enregistrer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_Enregistrer.Click

        Me.CursorSetHourglass()

        Me.Save()

        Me.CursorSetDefaut()
    End Sub

#End Region

#Region " Méthodes "
    Private Sub _AdhPrelAuto_DataStateChanged(ByVal sender As Object, ByVal e As DataStateChangedEventArgs)

        MajButtons()
    End Sub

    Private Sub cmbDetenteur_DetenteurChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbDetenteur.DetenteurChanged
        ' Commits the holder change to the bound copy only once the form is shown, so selections
        ' made while loading are not pushed.
        If Me.Visible Then
            dBindAdhPrelAuto.EndEdit()
        End If
    End Sub
    Private Sub cmbCatPrest_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbCatPrest.ValueChanged
        If _IsLoaded Then
            ' SelectedModel is the CategoriePrestation attached to each combo item in
            ' LoadCategories.
            Dim catPrest As CategoriePrestation = DirectCast(cmbCatPrest.SelectedModel, CategoriePrestation)
            _AdhPrelAuto.CategoriePrestation = catPrest
            If Me.Visible Then
                dBindAdhPrelAuto.EndEdit()
            End If
        End If
    End Sub
    Private Sub MajAffiche()

        If _AdhPrelAuto Is Nothing Then
            Return
        End If

        ' The warning appears only when modification is denied and the object is not read-only. A
        ' read-only object is simply disabled with no message.
        Pan_AvertModifInterdite.Visible = Not _AdhPrelAuto.IsAllowedModification And Not _AdhPrelAuto.IsReadOnly

        If Not _AdhPrelAuto.IsAllowedModification And Not _AdhPrelAuto.IsReadOnly Then
            Lbl_Avertissement.Text = "ATTENTION : Cette autorisation de prélèvement automatique n'est pas modifiable car vous ne disposez pas de droits de type <{0}>.".ToFormatInvariant(_AdhPrelAuto.Organisme.LibelleCourt)
        End If


        Me.BanniereTitre = If(
            _Mode = ModeMajObjet.Ajout,
            "Ajout d'une nouvelle autorisation de prélèvement automatique ",
            "Mise à jour de l'autorisation de prélèvement automatique n°{0}".ToFormatInvariant(_AdhPrelAuto.IdAdhesion)
        )

        ' Add mode checks the add right and update mode checks the modify right; read-only
        ' disables the lists in both modes.
        Dim isEnabled As Boolean = If(_Mode = ModeMajObjet.Ajout,
                                              _AdhPrelAuto.IsAllowedAjout And Not _AdhPrelAuto.IsReadOnly,
                                              _AdhPrelAuto.IsAllowedModification And Not _AdhPrelAuto.IsReadOnly)
        cmbCatPrest.ListeEnabled = isEnabled
        cmbDetenteur.ListeEnabled = isEnabled


        If _Mode = ModeMajObjet.Ajout Then
            Me.cmbCatPrest.Focus()
        Else
            Me.DtPick_DtDebAut.Focus()
        End If

        MajButtons()

    End Sub

    Private Sub LoadCombos()

        If _AdhPrelAuto Is Nothing Then Return

        LoadCategories()
        LoadDetenteurs()


    End Sub
    Private Sub LoadCategories()

        ' Without an organisme the list is empty, and the combo is then initialized with no items.
        _ColCatPrest = If(_AdhPrelAuto Is Nothing OrElse _AdhPrelAuto.Organisme Is Nothing, CategoriePrestationCollection.NewInstance, CategoriePrestationCollection.Load(_AdhPrelAuto.Organisme, True))

        ' A Nothing result from Load is replaced by an empty collection and the combo is cleared,
        ' so later code never sees Nothing.
        If _ColCatPrest Is Nothing Then
            _ColCatPrest = CategoriePrestationCollection.NewInstance
            cmbCatPrest.Clear()
        Else
            Dim catCombo As New StringComboItemCollection
            For Each catPrest As CategoriePrestation In _ColCatPrest
                catCombo.Add(catPrest.IdCategorie, catPrest.LibelleCategorie, catPrest)
            Next

            cmbCatPrest.Initialize(catCombo)
        End If

    End Sub

    Private Sub LoadDetenteurs()

        If _CurrentTiers Is Nothing Then
            _ColDetenteurs = Lordaren.InterServices.Objets.TiersCollection.NewInstance
            dBindTiers.DataSource = _ColDetenteurs
            Return
        End If

        ' For a Cheptel tiers, every tiers loaded for the same number is offered, with the latest
        ' activity start first. Any other type offers only the current tiers.
        If _CurrentTiers.NumeroTiers.TypeTiers = Lordaren.InterServices.Objets.TypeTiersEnum.Cheptel Then
            Dim colTiers As Lordaren.InterServices.Objets.TiersCollection = InterServices.Objets.TiersCollection.LoadNumTiers(_CurrentTiers.NumeroTiers)
            Dim tempCol As IEnumerable(Of Lordaren.InterServices.Objets.Tiers) = From ti As Lordaren.InterServices.Objets.Tiers In colTiers Select ti
            Dim tempColOrd = From ti As Lordaren.InterServices.Objets.Tiers In tempCol Order By ti.DateDebutActivite Descending Select ti
            ' An empty query gives a fresh empty collection instead of one built from the
            ' sequence.
            _ColDetenteurs = If(tempColOrd.Any = False, Lordaren.InterServices.Objets.TiersCollection.NewInstance, Lordaren.InterServices.Objets.TiersCollection.NewInstance(tempColOrd))
        Else
            Dim unitCol As Lordaren.InterServices.Objets.TiersCollection = Lordaren.InterServices.Objets.TiersCollection.NewInstance
            unitCol.Add(_CurrentTiers)
            _ColDetenteurs = unitCol
        End If
        dBindTiers.DataSource = _ColDetenteurs

        ' Selects the first holder when the binding has no current item.
        If dBindTiers.Current Is Nothing Then dBindTiers.MoveFirst()

    End Sub
    Private Sub MajButtons()

        If Me._AdhPrelAuto Is Nothing Then
            Me.Btn_Enregistrer.Enabled = False
            Me.Btn_Annuler.Enabled = False
        Else
            ' Both buttons share one state: enabled only when the copy is dirty, the right for the
            ' current mode is granted and the copy is not read-only.
            Dim isEnabled As Boolean = If(_Mode = ModeMajObjet.Ajout,
                                              _AdhPrelAuto.IsDirty And _AdhPrelAuto.IsAllowedAjout And Not _AdhPrelAuto.IsReadOnly,
                                              _AdhPrelAuto.IsDirty And _AdhPrelAuto.IsAllowedModification And Not _AdhPrelAuto.IsReadOnly)

            Me.Btn_Enregistrer.Enabled = isEnabled

            Me.Btn_Annuler.Enabled = isEnabled

        End If

    End Sub

    Private Sub Reload()

        Me.CursorSetHourglass()

        ' A copy with DataState None is not reloaded. Property change events are muted during the
        ' reload, and ResetCurrentItem then refreshes the bound controls once.
        If _AdhPrelAuto IsNot Nothing AndAlso _AdhPrelAuto.DataState <> DataState.None Then
            _AdhPrelAuto.RaisePropertyChangeEvents = False
            _AdhPrelAuto.Reload()
            _AdhPrelAuto.RaisePropertyChangeEvents = True
        End If
        dBindAdhPrelAuto.ResetCurrentItem()

        Me.MajAffiche()

        Me.CursorSetDefaut()

    End Sub

    Private Sub Save()

        If _AdhPrelAuto Is Nothing Then Return

        Me.CursorSetHourglass()

        ' Collects every authorization to persist in one SaveToDatabase call.
        Dim colAdh As AdhesionPrelAutoCollection = AdhesionPrelAutoCollection.NewInstance
        If _ActiveAdhesionPrelAuto IsNot Nothing Then
            Dim repons As UserMessageResponse = UserMessage.MessageQuestion(MessageQuestionType.YesNo, "Clôturer les autorisations actives ?", "Voulez-vous d'office clôturer les autres autorisations ouvertes pour cet organisme ?")
            If repons = UserMessageResponse.Yes Then
                For Each adh As AdhesionPrelAuto In _ActiveAdhesionPrelAuto
                    Dim adhesion As AdhesionPrelAuto = adh.Copy
                    ' Example: if the new authorization starts on day D, each other active one
                    ' gets D minus one day as its end date, so the periods do not overlap. Copies
                    ' are changed, not the caller's objects.
                    adhesion.DateFinAutorisation = _AdhPrelAuto.DateDebutAutorisation.AddDays(-1)
                    colAdh.Add(adhesion)
                Next
            End If
        End If
        ' The edited copy is added last, after any authorizations being ended.
        colAdh.Add(_AdhPrelAuto)

        ' On failure nothing is raised, the form stays open and only the cursor is reset.
        If colAdh.SaveToDatabase Then
            For Each adh As AdhesionPrelAuto In colAdh
                ' The edited copy is found by ObjectId. It is reloaded, reported as Creation in
                ' add mode or Modification otherwise, and the mode then switches to Modification.
                ' Every other item is reported as Modification.
                If adh.ObjectId = _AdhPrelAuto.ObjectId Then
                    Reload()
                    If _Mode = ModeMajObjet.Ajout Then
                        Me.OnAdhesionPrelAutoUpdated(New AdhesionPrelAutoUpdatedEventArgs(adh, ActionRealiseSurObjet.Creation))
                    Else
                        Me.OnAdhesionPrelAutoUpdated(New AdhesionPrelAutoUpdatedEventArgs(adh, ActionRealiseSurObjet.Modification))
                    End If
                    _Mode = ModeMajObjet.Modification
                Else
                    Me.OnAdhesionPrelAutoUpdated(New AdhesionPrelAutoUpdatedEventArgs(adh, ActionRealiseSurObjet.Modification))
                End If
            Next
            Me.Close()
        End If


        Me.CursorSetDefaut()

    End Sub

    ''' <summary>
    ''' Returns None when no question is needed: no copy, nothing dirty, right missing or read-only.
    ''' Otherwise it returns the user's Yes or No.
    ''' </summary>
    Private Function CheckSaveState() As UserMessageResponse

        If _AdhPrelAuto Is Nothing Then Return UserMessageResponse.None

        If Not _AdhPrelAuto.IsDirty Then Return UserMessageResponse.None

        Select Case _Mode
            Case ModeMajObjet.Ajout

                ' The Or is not short-circuited; both properties are read.
                If Not _AdhPrelAuto.IsAllowedAjout Or _AdhPrelAuto.IsReadOnly Then Return UserMessageResponse.None

                Return UserMessage.MessageQuestion(MessageQuestionType.YesNo, _
                                                   "Valider la création ?", _
                                                   "Cette autorisation de prélèvement est sur le point d'être créée. Voulez-vous enregistrer cette création avant de poursuivre ?")

            Case Else
                If Not _AdhPrelAuto.IsAllowedModification Or _AdhPrelAuto.IsReadOnly Then Return UserMessageResponse.None
                Return UserMessage.MessageQuestion(MessageQuestionType.YesNo, _
                                                   "Valider les modifications ?", _
                                                   "Cette autorisation de prélèvement a été modififiée. Voulez-vous enregistrer ces modifications avant de poursuivre ?")


        End Select

    End Function

#End Region

End Class
End Namespace
