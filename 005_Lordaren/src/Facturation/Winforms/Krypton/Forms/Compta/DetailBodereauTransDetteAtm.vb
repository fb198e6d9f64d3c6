' Lets the user build a debt-transfer bordereau by moving contribution records between an
' available grid and an attached grid. Each move is first passed to the bordereau's MajElement,
' and the lists change only when that call returns True. The constructor fills the year, species
' and title filters while loading is suspended; FormLoaded then lifts the suspension, loads both
' lists and opens a transaction on the data worker. Changing year or species rebuilds the
' contribution-type combo, and any filter change reloads only the available list, so the attached
' list stays as the user left it. Saving commits the transaction, while cancelling or confirming a
' close rolls it back.
#Region " Imports "

Imports GallaTor.Data
Imports GallaTor.Extensions
Imports GallaTor.UI.Core
Imports GallaTor.UI.Specialized
Imports GallaTor.Winforms.Krypton.Forms
Imports Lordaren.Facturation.Objets
Imports Lordaren.InterServices.Data
Imports Lordaren.InterServices.Objets
Imports TriState = GallaTor.Objets.Core.TriState

#End Region

Namespace Facturation.Winforms.Krypton.Forms.Compta

''' <summary>
''' The two binding sources show _ElementsDispo and _ElementsSelect; LoadElements replaces these
''' collections, and the add and remove methods edit them in place.
''' </summary>
Public NotInheritable Class DetailBodereauTransDetteAtm

#Region " Attributs "

    ''' <summary>
    ''' Rebuilt on every LoadElements call from the current type and title filters; it is the data
    ''' source of dBindElementsDispo.
    ''' </summary>
    Private _ElementsDispo As BilanCvoCotisationCollection
    ''' <summary>
    ''' Rebuilt from _Bord.Cotisations only on a full load, which happens in FormLoaded; after that
    ''' it changes only through the add and remove methods.
    ''' </summary>
    Private _ElementsSelect As BilanCvoCotisationCollection
    Private ReadOnly _DbWorker As InterServicesDataWorker
    Private ReadOnly _Bord As BordereauTransDetteAtm
    ''' <summary>
    ''' True while LoadTypeCotisation refills the type combo, so a ValueChanged raised during the
    ''' refill does not start a second reload; LoadTypeCotisation reloads the list itself.
    ''' </summary>
    Private _BypassTypeCotisationChangedEvent As Boolean
    ''' <summary>
    ''' True from construction until FormLoaded, so filter events raised while the constructor fills
    ''' the combos cannot start a load before the form is shown.
    ''' </summary>
    Private _BSuspendDataLoading As Boolean
    ''' <summary>
    ''' Save and cancel set it just before Close, so FormClosing does not ask the exit question
    ''' again on those paths.
    ''' </summary>
    Private _BAllowClosing As Boolean
    ''' <summary>
    ''' Transaction opened in FormLoaded; it is set to Nothing, which for a Guid is Guid.Empty,
    ''' after a commit or rollback.
    ''' </summary>
    Private _TransUid As Guid

#End Region

#Region " Constructeur "

    Public Sub New(bord As BordereauTransDetteAtm)

        InitializeComponent()

        If bord Is Nothing Then Throw New ArgumentNullException("bord")

        _BSuspendDataLoading = True
        _BAllowClosing = False

        ' Setup du worker de dbs
        _DbWorker = InterServicesDataWorker.NewInstance()
        _Bord = bord

        ' Récupèration de la liste des années
        cmbCampagne.FillAnnees(2009, _Bord.AnneeComptable.AnneeNumber)

        ' Espèce
        Dim refLots As RefFacturationDiversCollection = RefFacturationDiversCollection.NewInstance(DirectCast(DictionarySpecialized.CotisationEspeceDictionary.NewInstance(), Dictionary(Of String, RefFacturationDivers)).Values())
        Dim cotisCboItems As New RefDiversComboItemCollection()
        For Each model In refLots.OrderBy(Function(i) i.LibRef)
            cotisCboItems.Add(model)
        Next
        cmbEspece.Initialize(cotisCboItems)

        ' Avec ou sans titre ?
        Dim triCboItems As New TriStateComboItemCollection()
        ' Each option pairs a TriState value with its label; LoadElements and the remove methods
        ' read the selected model back as an Integer and cast it to TriState.
        triCboItems.Fill(TriState.Tous, "Tous", TriState.Non, "Non", TriState.Oui, "Oui")
        Me.cmbAvecTitre.Initialize(triCboItems)

        ' Both grids get the same columns, so an element moved from one grid to the other displays
        ' the same way.
        CreateColums(Me.dGrid_ElementsDispo)
        CreateColums(Me.dGrid_ElementsRattachees)

        ' Binding to the type first gives the binding source its schema, and the instance then
        ' replaces it.
        Me.dBindBordereauATM.DataSource = GetType(BordereauTransDetteAtm)
        If _Bord IsNot Nothing Then Me.dBindBordereauATM.DataSource = _Bord

    End Sub

#End Region

#Region " Méthodes "

    ''' <summary>
    ''' Order matters here: loading must be allowed before LoadElements(False), the call that fills
    ''' the attached list from the bordereau, and the transaction is opened only after that load.
    ''' </summary>
    Private Sub Me_FormLoaded(sender As Object, e As EventArgs) Handles Me.FormLoaded
        ' Restauration du Curosor
        Me.CursorSetDefaut()
        ' Autoriser le données
        _BSuspendDataLoading = False
        ' Recharger les éléments désormais
        LoadElements(False)
        ' Initialisation de la transaction
        _TransUid = _DbWorker.BeginTransaction()
    End Sub

    Private Sub Me_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' A close from anywhere other than save or cancel asks for confirmation on a bordereau
        ' that is not validated: Yes rolls back, No cancels the close. A validated bordereau
        ' closes with no question and no commit or rollback here.
        If Not _BAllowClosing And Not _Bord.HasValidation Then
            If ExitWithoutSaving() Then
                _DbWorker.RollbackTransaction(_TransUid)
                _TransUid = Nothing
            Else
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub Btn_AjouterLot_Click(sender As Object, e As EventArgs) Handles Btn_AjouterLot.Click
        AjouterElement()
    End Sub

    Private Sub Btn_RetirerLot_Click(sender As Object, e As EventArgs) Handles Btn_RetirerLot.Click
        RetirerElement()
    End Sub

    Private Sub btnAjouterTout_Click(sender As Object, e As EventArgs) Handles btnAjouterTout.Click
        AjouterTout()
    End Sub

    Private Sub btnRetirerTout_Click(sender As Object, e As EventArgs) Handles btnRetirerTout.Click
        RetirerTout()
    End Sub

    Private Sub Btn_Annuler_Click(sender As Object, e As EventArgs) Handles Btn_Annuler.Click
        If ExitWithoutSaving() Then
            ' On rollback la transaction
            _DbWorker.RollbackTransaction(_TransUid)
            _TransUid = Nothing
            ' Et on quitte
            _BAllowClosing = True
            Me.Close()
        End If
    End Sub

    Private Sub Btn_Enregistrer_Click(sender As Object, e As EventArgs) Handles Btn_Enregistrer.Click

        Me.CursorSetHourglass()

        ' Commit transac
        _DbWorker.CommitTransaction(_TransUid)
        _TransUid = Nothing

        _BAllowClosing = True

        Me.CursorSetDefaut()

        ' On close si c'est bon
        If _BAllowClosing Then
            Me.Close()
        End If

    End Sub

    Private Sub dGrid_ElementsDispo_DoubleClick(sender As Object, e As EventArgs) Handles dGrid_ElementsDispo.DoubleClick
        AjouterElement()
    End Sub

    Private Sub dGrid_ElementsRattachees_DoubleClick(sender As Object, e As EventArgs) Handles dGrid_ElementsRattachees.DoubleClick
        RetirerElement()
    End Sub

    Private Sub dGrid_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles dGrid_ElementsDispo.DataError, dGrid_ElementsRattachees.DataError
        ' Only errors raised while drawing cells are cancelled, which suppresses the default
        ' dialog; errors in other contexts keep their default handling.
        If e.Context = DataGridViewDataErrorContexts.Display Then
            ' Eviter le message hideux
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the user answers Yes; the cancel button and FormClosing both use it.
    ''' </summary>
    Private Shared Function ExitWithoutSaving() As Boolean
        Return UserMessage.MessageQuestion(MessageQuestionType.YesNo,
                                    "Quitter sans sauvegarder les modifications ?",
                                    "Etes-vous sûr de vouloir quitter cette fenêtre sans sauvegarder les modifications de la composition de ce bordereau de reversement ?"
                                    ) = UserMessageResponse.Yes
    End Function

    ''' <summary>
    ''' With no bordereau, or a validated one, all six buttons are disabled, save and cancel
    ''' included; otherwise the single-move buttons need a current row and the bulk buttons need a
    ''' non-empty list.
    ''' </summary>
    Private Sub MajAffiche()

        If ((_Bord Is Nothing) OrElse (_Bord.HasValidation)) Then
            Btn_AjouterLot.Enabled = False
            Btn_RetirerLot.Enabled = False
            btnAjouterTout.Enabled = False
            btnRetirerTout.Enabled = False
            Btn_Annuler.Enabled = False
            Btn_Enregistrer.Enabled = False
            Exit Sub
        End If

        Btn_AjouterLot.Enabled = (dBindElementsDispo.Current IsNot Nothing AndAlso dBindElementsDispo.Count > 0)
        Btn_RetirerLot.Enabled = (dBindElementsRattaches.Current IsNot Nothing AndAlso dBindElementsRattaches.Count > 0)
        btnAjouterTout.Enabled = (dBindElementsDispo.Count > 0)
        btnRetirerTout.Enabled = (dBindElementsRattaches.Count > 0)
        Btn_Annuler.Enabled = True
        Btn_Enregistrer.Enabled = True

    End Sub

    ''' <summary>
    ''' Shows both binding-source counts in the status bar, then refreshes the button states and
    ''' restores the cursor.
    ''' </summary>
    Protected Overrides Sub OnCompteElements(e As EventArgs)
        MyBase.OnCompteElements(e)
        Me.StatusSetInfo(FormIcons.Information, "Nb cotis. dispo. : {0} - Nb cotis. rattachées : {1}",
                                                dBindElementsDispo.Count, dBindElementsRattaches.Count)
        MajAffiche()
        Me.CursorSetDefaut()
    End Sub

    ''' <summary>
    ''' With bChangeDispoOnly True, only the available list is rebuilt; with False, the attached
    ''' list is also rebuilt from _Bord.Cotisations. The method returns without touching the lists
    ''' while loading is suspended, when no title option is selected, or when the bordereau or its
    ''' organisme is missing.
    ''' </summary>
    Private Sub LoadElements(bChangeDispoOnly As Boolean)

        If _BSuspendDataLoading Then Exit Sub

        Dim typeCoti As TypeCotisation = CType(cmbTypeCotisation.SelectedModel, TypeCotisation)

        If cmbAvecTitre.SelectedModel Is Nothing Then Exit Sub

        Dim avecTitres As TriState = CType(CType(cmbAvecTitre.SelectedModel, Integer), TriState)

        If _Bord Is Nothing OrElse _Bord.Organisme Is Nothing Then Exit Sub

        ' Binding to the element type shows an empty list in both grids while the collections are
        ' rebuilt.
        dBindElementsDispo.DataSource = GetType(BilanCvoCotisation)
        If bChangeDispoOnly = False Then dBindElementsRattaches.DataSource = GetType(BilanCvoCotisation)

        Me.CursorSetHourglass()

        _ElementsDispo = BilanCvoCotisationCollection.NewInstance()
        If bChangeDispoOnly = False Then _ElementsSelect = BilanCvoCotisationCollection.NewInstance()

        ' With no contribution type selected, the available list stays empty, but the attached
        ' list is still loaded.
        If typeCoti IsNot Nothing Then
            For Each bilCotis In BilanCvoCotisationCollection.LoadForTransfertDetteCvo(typeCoti, avecTitres, AddressOf HandleBaseFormEvents)
                ' The Tag holds the type code and the title flag, for example "12-True" for code
                ' 12 with a title. The remove methods compare it with their filter string to
                ' decide whether a removed element goes back to the available list.
                bilCotis.Tag = "{0}-{1}".ToFormatInvariant(bilCotis.CodeTypeCotisation, bilCotis.HasTitre)
                _ElementsDispo.Add(bilCotis)
            Next
        End If

        If bChangeDispoOnly = False Then
            For Each bilCotis In _Bord.Cotisations
                bilCotis.Tag = "{0}-{1}".ToFormatInvariant(bilCotis.CodeTypeCotisation, bilCotis.HasTitre)
                _ElementsSelect.Add(bilCotis)
            Next
        End If

        dBindElementsDispo.DataSource = _ElementsDispo
        dBindElementsRattaches.DataSource = _ElementsSelect

        dBindElementsDispo.ResetBindings(False)
        dBindElementsRattaches.ResetBindings(False)

        CompteElements()
        Me.CursorSetDefaut()

    End Sub

    ''' <summary>
    ''' Rebuilds the type combo for the chosen year and species, using the organisme fetched by code
    ''' "ATMRU" and the bordereau's organisme, then reloads the available list. If any input is
    ''' missing or no type is found, the combo is cleared, and the reload leaves the available list
    ''' empty because no type is selected.
    ''' </summary>
    Private Sub LoadTypeCotisation()
        _BypassTypeCotisationChangedEvent = True
        If cmbCampagne.Annee IsNot Nothing AndAlso _Bord IsNot Nothing AndAlso _Bord.Organisme IsNot Nothing Then
            Dim refLot = TryCast(cmbEspece.SelectedModel, RefFacturationDivers)
            If refLot IsNot Nothing Then
                ' Chargement des types de cotisations disponibles
                Dim atmOrg As Organisme = Organisme.GetOrganisme("ATMRU")
                Dim cboCoti As New IntegerComboItemCollection()
                For Each typCoti In TypeCotisationCollection.Load(refLot.ValRef, cmbCampagne.Annee, atmOrg, _Bord.Organisme)
                    cboCoti.Add(typCoti.IdTypeCotisation, typCoti.Libelle, typCoti)
                Next
                If cboCoti IsNot Nothing AndAlso cboCoti.Count <> 0 Then
                    cmbTypeCotisation.Initialize(cboCoti)
                    CompteElements()
                    LoadElements(True)
                    ' On both paths the bypass flag is lowered only after LoadElements has run.
                    _BypassTypeCotisationChangedEvent = False
                    Exit Sub
                End If
            End If
        End If
        cmbTypeCotisation.Clear()
        LoadElements(True)
        _BypassTypeCotisationChangedEvent = False
    End Sub

    ''' <summary>
    ''' Moves the current available row only when MajElement accepts it with TranfererAtm; otherwise
    ''' both lists stay unchanged. The row is removed from the available list by ObjectId, first
    ''' match only.
    ''' </summary>
    Private Sub AjouterElement()

        If _Bord Is Nothing Then Exit Sub
        If _Bord.HasValidation Then Exit Sub

        Me.CursorSetHourglass()

        Dim entity As BilanCvoCotisation = DirectCast(dBindElementsDispo.Current, BilanCvoCotisation)

        If entity IsNot Nothing Then

            If _Bord.MajElement(entity, ActionTransfertAtm.TranfererAtm) Then

                _ElementsSelect.Add(entity)

                For i = 0 To _ElementsDispo.Count - 1
                    If _ElementsDispo(i).ObjectId = entity.ObjectId Then
                        _ElementsDispo.RemoveAt(i)
                        Exit For
                    End If
                Next

                ' Bind
                Me.CompteElements()
            End If

        End If

        Me.CursorSetDefaut()

    End Sub

    Private Sub RetirerElement()

        If _Bord Is Nothing Then Exit Sub
        If _Bord.HasValidation Then Exit Sub

        Me.CursorSetHourglass()

        Dim entity As BilanCvoCotisation = DirectCast(dBindElementsRattaches.Current, BilanCvoCotisation)

        ' Short-circuiting keeps MajElement from being called when no row is current.
        If entity IsNot Nothing AndAlso _Bord.MajElement(entity, ActionTransfertAtm.OterTransfertAtm) Then

            Dim typCotis As TypeCotisation = DirectCast(cmbTypeCotisation.SelectedModel, TypeCotisation)

            If cmbAvecTitre.SelectedModel IsNot Nothing Then
                Dim avecTitres As TriState = CType(CType(cmbAvecTitre.SelectedModel, Integer), TriState)

                ' Example: type id 12 with Tous gives "12-False¤12-True¤". Once the leading ¤ is
                ' added, the tag "12-True" is found as "¤12-True¤". With no type selected, the
                ' filter stays "NOTHING"; "¤NOTHING" has only one ¤, so no search string, which
                ' has two, can match.
                Dim filter As String = "NOTHING"
                If typCotis IsNot Nothing Then
                    filter = String.Empty
                    If avecTitres = TriState.Non Or avecTitres = TriState.Tous Then
                        filter &= "{0}-{1}¤".ToFormatInvariant(typCotis.IdTypeCotisation, False)
                    End If
                    If avecTitres = TriState.Oui Or avecTitres = TriState.Tous Then
                        filter &= "{0}-{1}¤".ToFormatInvariant(typCotis.IdTypeCotisation, True)
                    End If
                End If

                ' An element whose tag does not match is still removed from the attached list
                ' below; it is simply not added back to the available list.
                If ("¤" & filter).Contains("¤" & entity.Tag.ToString() & "¤") Then
                    _ElementsDispo.Add(entity)
                End If

                For i = 0 To _ElementsSelect.Count - 1
                    If _ElementsSelect.Item(i).ObjectId = entity.ObjectId Then
                        ' Focus moves to the save button when the last attached element is about
                        ' to be removed, before the grid empties.
                        If _ElementsSelect.Count = 1 Then
                            Btn_Enregistrer.Focus()
                        End If
                        _ElementsSelect.RemoveAt(i)
                        Exit For
                    End If
                Next

                CompteElements()
            End If

        End If

        Me.CursorSetDefaut()

    End Sub

    ''' <summary>
    ''' The whole available list goes to MajElement in one call. On True, every element moves and
    ''' the available list is cleared; on False, neither list changes.
    ''' </summary>
    Private Sub AjouterTout()
        If _Bord Is Nothing Then Exit Sub
        If _Bord.HasValidation Then Exit Sub

        Me.CursorSetHourglass()

        If _Bord.MajElement(_ElementsDispo, ActionTransfertAtm.TranfererAtm) Then
            For Each item In _ElementsDispo
                _ElementsSelect.Add(item)
            Next
            _ElementsDispo.Clear()
            CompteElements()
        End If

        Me.CursorSetDefaut()
    End Sub

    ''' <summary>
    ''' Uses the same filter as RetirerElement. Once MajElement accepts the whole attached list,
    ''' only matching elements return to the available list, and the attached list is emptied either
    ''' way.
    ''' </summary>
    Private Sub RetirerTout()
        If _Bord Is Nothing Then Exit Sub
        If _Bord.HasValidation Then Exit Sub

        Me.CursorSetHourglass()

        Dim typCotis As TypeCotisation = DirectCast(cmbTypeCotisation.SelectedModel, TypeCotisation)

        If cmbAvecTitre.SelectedModel IsNot Nothing Then
            Dim avecTitres As TriState = CType(CType(cmbAvecTitre.SelectedModel, Integer), TriState)

            Dim filter As String = "NOTHING"
            If typCotis IsNot Nothing Then
                filter = String.Empty
                If avecTitres = TriState.Non Or avecTitres = TriState.Tous Then
                    filter &= "{0}-{1}¤".ToFormatInvariant(typCotis.IdTypeCotisation, False)
                End If
                If avecTitres = TriState.Oui Or avecTitres = TriState.Tous Then
                    filter &= "{0}-{1}¤".ToFormatInvariant(typCotis.IdTypeCotisation, True)
                End If
            End If

            If _Bord.MajElement(_ElementsSelect, ActionTransfertAtm.OterTransfertAtm) Then
                For Each bilCotis In _ElementsSelect
                    If ("¤" & filter).Contains("¤" & bilCotis.Tag.ToString() & "¤") Then
                        _ElementsDispo.Add(bilCotis)
                    End If
                Next
                Me.Btn_Enregistrer.Focus()
                _ElementsSelect.Clear()
                CompteElements()
            End If
        End If

        Me.CursorSetDefaut()
    End Sub

    Private Shared Sub CreateColums(ByRef dGrid As GallaTor.Winforms.Krypton.Controls.DataGridView)

        ' Clearing first means a second call does not add duplicate columns.
        dGrid.Columns.Clear()

        Dim col As DataGridViewColumn

        col = CreateColumn(dGrid, "LibelleNumeroOrdreComplet", "N° Fact.", 100, True, True, "", DataGridViewContentAlignment.MiddleCenter, True)
        col = CreateColumn(dGrid, "NumeroTiersComplet", "Cheptel", 80, True, True, "", DataGridViewContentAlignment.MiddleCenter, False)
        col = CreateColumn(dGrid, "FactureDestinataire1", "Nom", 250, True, True, "", DataGridViewContentAlignment.MiddleLeft, False)
        col = CreateColumn(dGrid, "FactureCommune", "Commune", 150, False, True, "", DataGridViewContentAlignment.MiddleLeft, False)
        col = CreateColumn(dGrid, "LibelleCvoTotalHT", "CVO - HT", 75, False, True, "", DataGridViewContentAlignment.MiddleRight, False)
        col = CreateColumn(dGrid, "LibelleCvoTotalTVA", "CVO - TVA", 75, False, True, "", DataGridViewContentAlignment.MiddleRight, False)
        col = CreateColumn(dGrid, "LibelleCvoTotalTTC", "CVO - TTC", 75, False, True, "", DataGridViewContentAlignment.MiddleRight, False)

    End Sub

    ''' <summary>
    ''' Status text shown when the base form starts its search phase.
    ''' </summary>
    Protected Overrides Sub BeginExecQueryAction(e As BeginExecQueryEventArgs)
        MyBase.BeginExecQueryAction(e)
        Me.StatusSetInfo(FormIcons.Loupe, "Recherche des cotisations transférables ...")
    End Sub

    ''' <summary>
    ''' Status text shown when the base form starts loading the results.
    ''' </summary>
    Protected Overrides Sub BeginLoadDataAction(e As BeginLoadDataEventArgs)
        MyBase.BeginLoadDataAction(e)
        Me.StatusSetInfo(FormIcons.Import, "Chargement des cotisations transférables ...")
    End Sub

#End Region

#Region " Evènements bindés "

    ''' <summary>
    ''' A year or species change rebuilds the type combo, which in turn reloads the available list.
    ''' </summary>
    Private Sub ctlCampagne_AnneeChanged(sender As Object, e As EventArgs) Handles cmbCampagne.AnneeChanged
        LoadTypeCotisation()
    End Sub

    Private Sub cmbEspece_ValueChanged(sender As Object, e As EventArgs) Handles cmbEspece.ValueChanged
        LoadTypeCotisation()
    End Sub

    ''' <summary>
    ''' A title-filter change reloads only the available list and keeps the attached one.
    ''' </summary>
    Private Sub cmbAvecTitre_ValueChanged(sender As Object, e As EventArgs) Handles cmbAvecTitre.ValueChanged
        LoadElements(True)
    End Sub

    Private Sub cmbTypeCotisation_ValueChanged(sender As Object, e As EventArgs) Handles cmbTypeCotisation.ValueChanged
        ' Skipped while LoadTypeCotisation refills the combo, because that method reloads the list
        ' itself.
        If _BypassTypeCotisationChangedEvent = False Then
            LoadElements(True)
        End If
    End Sub

    ''' <summary>
    ''' A change of the current row in either list refreshes the button states.
    ''' </summary>
    Private Sub dBind_RecusRattachees_CurrentChanged(sender As Object, e As EventArgs) Handles dBindElementsRattaches.CurrentChanged
        MajAffiche()
    End Sub

    Private Sub dBindCommandesEnCours_CurrentChanged(sender As Object, e As EventArgs) Handles dBindElementsDispo.CurrentChanged
        MajAffiche()
    End Sub

#End Region

#Region " Protected "

    Private _Disposed As Boolean = False
    ''' <summary>
    ''' The _Disposed guard makes repeated calls do nothing. The worker is disposed only when
    ''' disposing is True, and the base Dispose runs once.
    ''' </summary>
    Protected Overrides Sub AdditionnalDispose(disposing As Boolean)
        If Not Me._Disposed Then
            If disposing Then
                ' Release other disposable objects
                If _DbWorker IsNot Nothing Then _DbWorker.Dispose()
            End If
            Me._Disposed = True
            MyBase.Dispose(disposing)
        End If
    End Sub

#End Region

End Class

End Namespace
