' Lets the user compose a reversal slip (BordereauAtm) by moving elements between an "available"
' grid and an "attached" grid, with bordereaux or invoices depending on the mode. The constructor
' builds the columns, binding and filter combo while loading is suspended. FormLoaded then does a
' full load of both lists. A change of fiscal year or filter reloads only the available list,
' leaving out ids already attached. Each move asks the element to attach or detach itself and
' records it by IdBilanCvo. Save passes those records to TraiterConstitution and closes only when
' it succeeds.
Imports System.ComponentModel
Imports GallaTor.Data
Imports GallaTor.Extensions
Imports GallaTor.Objets.References
Imports GallaTor.UI.Core
Imports GallaTor.UI.Specialized
Imports GallaTor.Winforms.Krypton.Controls
Imports Lordaren.Facturation.Objets
Imports Lordaren.InterServices.Objets

Namespace Facturation.Winforms.Krypton.Forms.Compta
Public NotInheritable Class DetailBodereauAtm

#Region " Champs d'instance "
    ''' <summary>
    ''' Available elements; a new list is built on every LoadElements call, whatever its argument.
    ''' </summary>
    Private _ElementsDispo As BindingList(Of BaseBilanCvoElementAtm)
    ''' <summary>
    ''' Attached elements; rebuilt only on a full load, so changing the filter or year keeps
    ''' attachments the user has not saved yet.
    ''' </summary>
    Private _ElementsSelect As BindingList(Of BaseBilanCvoElementAtm)
    ''' <summary>
    ''' Elements whose attachment changed since the form opened, keyed by IdBilanCvo; its values are
    ''' what Save hands to TraiterConstitution.
    ''' </summary>
    Private ReadOnly _ListeASauvagarder As Dictionary(Of Integer, BaseBilanCvoElementAtm)
    ''' <summary>
    ''' Set while the filter combo is being repopulated, so its ValueChanged does not trigger a
    ''' second reload on top of the one FillComboDemandeFacturationFilter already does.
    ''' </summary>
    Private _IsLoadingFilterDemFact As Boolean
    Private ReadOnly _Bord As BordereauAtm
    Private ReadOnly _Mode As ModeConstitutionBordAtm
    ''' <summary>
    ''' True from the constructor until FormLoaded, which makes LoadElements do nothing, so the
    ''' filter fill done during construction runs no query.
    ''' </summary>
    Private _BSuspendDataLoading As Boolean
    ''' <summary>
    ''' Set only after a successful save or a confirmed cancel, so FormClosing then skips its
    ''' confirmation prompt.
    ''' </summary>
    Private _BAllowClosing As Boolean
#End Region

#Region " Constructeur "
    ''' <summary>
    ''' A null slip is rejected after InitializeComponent, because every later step reads _Bord's
    ''' organism, year and collections.
    ''' </summary>
    Public Sub New(ByVal bord As BordereauAtm, ByVal mode As ModeConstitutionBordAtm)
        InitializeComponent()
        If bord Is Nothing Then Throw New ArgumentNullException(NameOf(bord))
        _BSuspendDataLoading = True
        _BAllowClosing = False
        _Bord = bord
        _Mode = mode


        ctlExerciceComptable.FillAnnees(2009, _Bord.AnneeComptable.AnneeNumber)
        CreateColums(dGrid_ElementsDispo)
        CreateColums(dGrid_ElementsRattachees)


        ' Binding..........
        dBindBordereauATM.DataSource = GetType(BordereauAtm)
        If (Not _Bord Is Nothing) Then dBindBordereauATM.DataSource = _Bord
        '----


        ' Les libelés
        Select Case _Mode
            ' NonDefini keeps the designer's label texts.
            Case ModeConstitutionBordAtm.NonDefini
            Case ModeConstitutionBordAtm.Bordereaux
                Me.lblElementDispo.Text = "Liste des bordereaux à reverser"
                Me.lblElementRattaches.Text = "Liste des bordereaux rattachés à ce reversement"
            Case ModeConstitutionBordAtm.Factures

                Me.lblElementDispo.Text = "Liste des factures (titres) à reverser"
                Me.lblElementRattaches.Text = "Liste des factures (titres) rattachées à ce reversement"
        End Select

        _IsLoadingFilterDemFact = False
        ' Runs while _BSuspendDataLoading is still True, so only the combo is filled and the
        ' LoadElements(True) inside it returns at once.
        Me.FillComboDemandeFacturationFilter()
        ' Created after the filter fill; this order works only because that fill loads nothing and
        ' never reaches the move methods that use the dictionary.
        _ListeASauvagarder = New Dictionary(Of Integer, BaseBilanCvoElementAtm)
    End Sub
#End Region

#Region " Binding sources et boutons événements: Manipulations events "
    ''' <summary>
    ''' Lifts the load suspension, then does a full load, filling the attached list from the slip
    ''' itself.
    ''' </summary>
    Private Sub Me_FormLoaded(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.FormLoaded
        Me.CursorSetDefaut()
        _BSuspendDataLoading = False
        LoadElements(False)
    End Sub

    Private Sub Me_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' The question is asked only when closing is not already allowed and the slip is not
        ' validated; a validated slip closes without asking. Answering No cancels the close.
        If _BAllowClosing = False And _Bord.HasValidation = False AndAlso ExitWithoutSaving() = False Then
            e.Cancel = True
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
        ' _BAllowClosing is set before Close so FormClosing does not ask the same question a
        ' second time.
        If ExitWithoutSaving() = True Then
            _BAllowClosing = True
            Me.Close()
        End If
    End Sub

    Private Sub Btn_Enregistrer_Click(sender As Object, e As EventArgs) Handles Btn_Enregistrer.Click

        Me.CursorSetHourglass()

        ' TraiterConstitution receives every element changed during the session. If it returns
        ' False the form stays open with the pending changes and lists unchanged.
        If _Bord.TraiterConstitution(_ListeASauvagarder.Values) Then _BAllowClosing = True

        Me.CursorSetDefaut()
        If _BAllowClosing = True Then Me.Close()

    End Sub

    Private Sub dGrid_ElementsDispo_DoubleClick(sender As Object, e As EventArgs) Handles dGrid_ElementsDispo.DoubleClick
        AjouterElement()
    End Sub

    Private Sub dGrid_ElementsRattachees_DoubleClick(sender As Object, e As EventArgs) Handles dGrid_ElementsRattachees.DoubleClick
        RetirerElement()
    End Sub

    ''' <summary>
    ''' Only display-context data errors are swallowed, so a value the grid cannot format does not
    ''' raise the default error dialog; errors in other contexts keep the default handling.
    ''' </summary>
    Private Sub dGrid_DataError(ByVal sender As Object, ByVal e As DataGridViewDataErrorEventArgs) Handles dGrid_ElementsDispo.DataError, dGrid_ElementsRattachees.DataError
        If (e.Context = DataGridViewDataErrorContexts.Display) Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Shared by both grids: a cell whose text parses as a decimal zero (current culture) is
    ''' blanked and drawn grey and centred. For example "0" or "0,00" becomes an empty grey cell,
    ''' while "12,50" or non-numeric text keeps the normal style.
    ''' </summary>
    Private Sub dGrid_ElementsDispo_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles dGrid_ElementsDispo.CellFormatting, dGrid_ElementsRattachees.CellFormatting
        If Not e.Value Is Nothing Then

            Dim NewCellStyle As New DataGridViewCellStyle(e.CellStyle)
            NewCellStyle.BackColor = Color.FromArgb(220, 220, 220)
            NewCellStyle.SelectionBackColor = Color.FromArgb(170, 170, 170)
            NewCellStyle.ForeColor = Color.Black
            NewCellStyle.SelectionForeColor = Color.Black
            NewCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

            Dim Res As Decimal
            If Decimal.TryParse(e.Value.ToString, Res) AndAlso Res = 0 Then
                e.CellStyle.ApplyStyle(NewCellStyle)
                e.Value = String.Empty
            End If

        End If
    End Sub
#End Region

#Region " Binding sources et boutons événements: Proc évts "
    ''' <summary>
    ''' Modal Yes/No question; returns True only for Yes.
    ''' </summary>
    Private Shared Function ExitWithoutSaving() As Boolean
        Dim resQ As UserMessageResponse = UserMessage.MessageQuestion(MessageQuestionType.YesNo, "Quitter sans sauvegarder les modifications ?", "Etes-vous sûr de vouloir quitter cette fenêtre sans sauvegarder les modifications de la composition de ce bordereau de reversement ?")

        If resQ = UserMessageResponse.Yes Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' With no slip or a validated slip, every button is disabled, including Cancel and Save, so
    ''' the form becomes read-only. Otherwise the single-move buttons need a current row, and the
    ''' bulk buttons need at least one row.
    ''' </summary>
    Private Sub MajAffiche()
        If _Bord Is Nothing OrElse _Bord.HasValidation Then
            Btn_AjouterLot.Enabled = False
            Btn_RetirerLot.Enabled = False
            btnAjouterTout.Enabled = False
            btnRetirerTout.Enabled = False
            Btn_Annuler.Enabled = False
            Btn_Enregistrer.Enabled = False

        Else
            Btn_AjouterLot.Enabled = (dBindElementsDispo.Current IsNot Nothing AndAlso dBindElementsDispo.Count > 0)
            Btn_RetirerLot.Enabled = (dBindElementsRattaches.Current IsNot Nothing AndAlso dBindElementsRattaches.Count > 0)
            btnAjouterTout.Enabled = (dBindElementsDispo.Count > 0)
            btnRetirerTout.Enabled = (dBindElementsRattaches.Count > 0)
            Btn_Annuler.Enabled = True
            Btn_Enregistrer.Enabled = True
        End If
        ' The demand filter only makes sense for invoices, so it is visible only in Factures mode.
        cmbFilterDemFact.Visible = Me._Mode = ModeConstitutionBordAtm.Factures
    End Sub

    ''' <summary>
    ''' Writes the counts of both binding sources to the status bar with wording for the current
    ''' mode, then re-evaluates the button states and resets the cursor.
    ''' </summary>
    Protected Overrides Sub OnCompteElements(ByVal e As EventArgs)
        MyBase.OnCompteElements(e)

        Select Case Me._Mode
            Case ModeConstitutionBordAtm.NonDefini
            Case ModeConstitutionBordAtm.Bordereaux
                StatusSetInfo(FormIcons.Information, "Nb bord. dispo. : {0} - Nb bord. rattachés : {1}", dBindElementsDispo.Count, dBindElementsRattaches.Count)
            Case ModeConstitutionBordAtm.Factures
                StatusSetInfo(FormIcons.Information, "Nb fact. dispo. : {0} - Nb fact. rattachées : {1}", dBindElementsDispo.Count, dBindElementsRattaches.Count)
        End Select

        MajAffiche()
        CursorSetDefaut()
    End Sub

    Private Sub FillComboDemandeFacturationFilter()
        ' The flag also blocks re-entry if Initialize raises ValueChanged or the year changes
        ' during the fill.
        If Not _IsLoadingFilterDemFact Then
            _IsLoadingFilterDemFact = True
            ' *******  CHARGEMENT DES FILTRES 
            Dim cmd As New StringComboItemCollection()
            Dim exercice As Annee = Me.ctlExerciceComptable.Annee
            Dim o As Organisme = Nothing
            If Not _Bord Is Nothing Then o = _Bord.Organisme

            ' Every mode gets the "< Non filtré >" entry with key "0" and no model. Only Factures
            ' mode, with a year and an organism, also gets one entry per demand, keyed by its id
            ' and carrying the demand as model.
            Select Case _Mode
                Case ModeConstitutionBordAtm.Bordereaux
                    cmd.Add("0", "< Non filtré >", Nothing) ' Pas de select sur cvobovin
                Case ModeConstitutionBordAtm.Factures
                    cmd.Add("0", "< Non filtré >", Nothing)
                    If exercice IsNot Nothing AndAlso Not o Is Nothing Then
                        For Each dem As DemandeFacturation In DemandeFacturationCollection.Load(exercice, o, False, False)
                            cmd.Add(dem.IdDemandeFacturation.ToNumberInvariantString, "{0} - {1} ({2})".ToFormatInvariant(dem.LibelleNumeroDemande, dem.LibelleObjet, dem.LibelleTypeFacture), dem)
                        Next
                    End If
                Case ModeConstitutionBordAtm.NonDefini
                    cmd.Add("0", "< Non filtré >", Nothing)
                Case Else
                    cmd.Add("0", "< Non filtré >", Nothing)
            End Select

            cmbFilterDemFact.Initialize(cmd)
            ' Reloads only the available list for the new year or filter; the attached list and
            ' pending changes are kept.
            LoadElements(True)
            _IsLoadingFilterDemFact = False
        End If
    End Sub

    ''' <summary>
    ''' Needs loading not suspended, a selected year and a slip with an organism. With
    ''' bChangeDispoOnly False both lists are rebuilt and the attached list comes from the slip's
    ''' own collections. With True only the available list is rebuilt and already-attached ids are
    ''' left out of it.
    ''' </summary>
    Private Sub LoadElements(bChangeDispoOnly As Boolean)
        If Not _BSuspendDataLoading AndAlso Not ctlExerciceComptable.Annee Is Nothing AndAlso Not _Bord Is Nothing AndAlso Not _Bord.Organisme Is Nothing Then

            ' Both sources are pointed at the element type before new lists are built, which
            ' detaches the grids from the old lists.
            dBindElementsDispo.DataSource = GetType(IElementBordereauAtm)
            If Not bChangeDispoOnly Then dBindElementsRattaches.DataSource = GetType(IElementBordereauAtm)

            CursorSetHourglass()

            _ElementsDispo = New BindingList(Of BaseBilanCvoElementAtm)
            If Not bChangeDispoOnly Then _ElementsSelect = New BindingList(Of BaseBilanCvoElementAtm)

            If Not Me.ctlExerciceComptable.Annee Is Nothing Then


                '*****  CHARGEMENT DES ELEMENTS DISPONIBLE: FILTRES ******
                Dim HsOldDbElt As New HashSet(Of Integer)
                ' Ids of the current attachments. For example, attached ids 12 and 15 with a query
                ' returning 12, 14 and 15 leave only 14 available.
                If bChangeDispoOnly Then
                    For Each oldelt As BaseBilanCvoElementAtm In _ElementsSelect
                        HsOldDbElt.Add(oldelt.IdBilanCvo)
                    Next
                End If

                Select Case _Mode
                    Case ModeConstitutionBordAtm.NonDefini
                    Case ModeConstitutionBordAtm.Bordereaux

                        For Each bordelt As BilanCvoBordereau In BilanCvoBordereauCollection.LoadDispoForReversementAtm(Me.ctlExerciceComptable.Annee, _Bord.Organisme, _Bord.DateClotureCompte, AddressOf HandleBaseFormEvents)
                            ' The tag records the year, organism and demand code the element was
                            ' loaded under. RetirerElement and RetirerTout compare it with the
                            ' current filter to decide whether a detached element goes back into
                            ' the available list.
                            bordelt.Tag = (New ElementTag(Me.ctlExerciceComptable.Annee, _Bord.Organisme, bordelt))

                            If Not HsOldDbElt.Contains(bordelt.IdBilanCvo) Then
                                _ElementsDispo.Add(bordelt)
                            End If
                        Next

                        ' Ici je sais qu'il ne sont pas dispo pour rattachement et par conséquent je les chargent directement à partir du obredereau en cours de mise à jour
                        ' Et non à partir de la recherche dans la base de données ( ceci étant déjà effectué dans la classe bordereau
                        If Not bChangeDispoOnly Then


                            ' On a full load the attached elements are tagged too, so they can be
                            ' matched against the filter when they are detached later.
                            For Each bordelt As BilanCvoBordereau In _Bord.Bordereaux
                                bordelt.Tag = (New ElementTag(Me.ctlExerciceComptable.Annee, _Bord.Organisme, bordelt))
                                _ElementsSelect.Add(bordelt)
                            Next
                        End If

                    Case ModeConstitutionBordAtm.Factures

                        ' Nothing when the unfiltered entry is selected; the query receives it as
                        ' is.
                        Dim dem As DemandeFacturation = Me.cmbFilterDemFact.GiveSelectedModel(Of DemandeFacturation)()

                        For Each fact As BilanCvoFacture In BilanCvoFactureCollection.LoadDispoForReversementAtm(Me.ctlExerciceComptable.Annee, _Bord.Organisme, dem, AddressOf HandleBaseFormEvents)
                            fact.Tag = (New ElementTag(Me.ctlExerciceComptable.Annee, _Bord.Organisme, fact))
                            If Not HsOldDbElt.Contains(fact.IdBilanCvo) Then
                                _ElementsDispo.Add(fact)
                            End If
                        Next
                        ' Ici je sais qu'il ne sont pas dispo pour rattachement et par conséquent je les chargent directement à partir du obredereau en cours de mise à jour
                        ' Et non à partir de la recherche dans la base de données ( ceci étant déjà effectué dans la classe bordereau
                        If Not bChangeDispoOnly Then
                            For Each fact As BilanCvoFacture In _Bord.Factures
                                fact.Tag = (New ElementTag(Me.ctlExerciceComptable.Annee, _Bord.Organisme, fact))
                                _ElementsSelect.Add(fact)
                            Next
                        End If
                End Select

            End If
            ' Both sources are reassigned even on a partial reload; in that case _ElementsSelect
            ' is the same list object as before.
            dBindElementsDispo.DataSource = _ElementsDispo
            dBindElementsRattaches.DataSource = _ElementsSelect
            dBindElementsDispo.ResetBindings(False)
            dBindElementsRattaches.ResetBindings(False)
            ' Refreshes the status counts and button states after the lists change.
            CompteElements()
            CursorSetDefaut()
        End If
    End Sub

#Region " Manipulations Commande"
    ''' <summary>
    ''' Insert-or-replace keyed by IdBilanCvo, so adding and then removing the same element leaves
    ''' one entry holding its latest state. Entries are never removed, so Save also receives
    ''' elements that ended up back in their original state.
    ''' </summary>
    Private Sub AddToDirtyElements(ByVal elt As BaseBilanCvoElementAtm)
        If _ListeASauvagarder.ContainsKey(elt.IdBilanCvo) Then
            _ListeASauvagarder.Item(elt.IdBilanCvo) = elt
        Else
            _ListeASauvagarder.Add(elt.IdBilanCvo, elt)
        End If
    End Sub

    ''' <summary>
    ''' An element already marked as reversed moves without calling ReverserAtm (OrElse
    ''' short-circuit). Otherwise ReverserAtm(_Bord) must return True, or nothing moves and nothing
    ''' is recorded.
    ''' </summary>
    Private Sub AjouterElement()
        If Not _Bord Is Nothing AndAlso Not _Bord.HasValidation Then
            Dim Elt As BaseBilanCvoElementAtm = CType(dBindElementsDispo.Current, BaseBilanCvoElementAtm)
            If Not Elt Is Nothing Then
                If Elt.EstReverseAtm OrElse Elt.ReverserAtm(_Bord) Then
                    _ElementsSelect.Add(Elt)
                    AddToDirtyElements(Elt)
                    ' Je retire de la liste des dispo en gérant la mise à jour directe sans binding
                    For I As Integer = 0 To _ElementsDispo.Count - 1
                        ' Found by ObjectId; only the first match is removed.
                        If _ElementsDispo.Item(I).ObjectId = Elt.ObjectId Then
                            _ElementsDispo.RemoveAt(I)
                            Exit For
                        End If
                    Next
                    CompteElements()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Works on the current row of the attached list. The filter's tag uses 0 when unfiltered,
    ''' which accepts any demand.
    ''' </summary>
    Private Sub RetirerElement()
        If Not _Bord Is Nothing AndAlso Not _Bord.HasValidation Then
            Dim Elt As BaseBilanCvoElementAtm = CType(dBindElementsRattaches.Current, BaseBilanCvoElementAtm)
            If Not Elt Is Nothing Then
                Dim dem As DemandeFacturation = Me.cmbFilterDemFact.GiveSelectedModel(Of DemandeFacturation)()
                Dim DemTAg As ElementTag = If(dem Is Nothing, New ElementTag(Me.ctlExerciceComptable.Annee, _Bord.Organisme, 0), New ElementTag(Me.ctlExerciceComptable.Annee, _Bord.Organisme, dem.IdDemandeFacturation))
                ' An element not marked as reversed is detached freely; a reversed one needs
                ' OterReversementAtm to succeed, or nothing happens.
                If Not Elt.EstReverseAtm OrElse Elt.OterReversementAtm() Then
                    AddToDirtyElements(CType(Elt, BaseBilanCvoElementAtm))
                    ' The element reappears as available only if its tag matches the current year,
                    ' organism and (when filtered) demand. For example, with the filter on demand
                    ' 7, an element tagged 9 leaves the attached list but is not shown as
                    ' available.
                    If DemTAg.IsSameTag(CType(Elt.Tag, ElementTag)) Then _ElementsDispo.Add(Elt)
                    For I As Integer = 0 To _ElementsSelect.Count - 1
                        If _ElementsSelect.Item(I).ObjectId = Elt.ObjectId Then
                            ' When the last attached row is about to be removed, focus moves to
                            ' the Save button first.
                            If _ElementsSelect.Count = 1 Then Btn_Enregistrer.Focus()
                            _ElementsSelect.RemoveAt(I)
                            Exit For
                        End If
                    Next
                    CompteElements()
                End If
            End If
        End If
    End Sub

    Private Sub AjouterTout()
        If Not _Bord Is Nothing AndAlso Not _Bord.HasValidation Then
            For I As Integer = 0 To _ElementsDispo.Count - 1
                If _ElementsDispo.Count = 0 Then Exit For
                Dim elt As BaseBilanCvoElementAtm = _ElementsDispo.Item(I)
                If elt.EstReverseAtm OrElse elt.ReverserAtm(_Bord) Then

                    AddToDirtyElements(elt)
                    _ElementsSelect.Add(elt)
                    If _ElementsDispo.Count = 1 Then Btn_Enregistrer.Focus()
                    _ElementsDispo.RemoveAt(I)
                    I -= 1
                Else
                    ' The first element whose ReverserAtm fails stops the whole operation; the
                    ' elements already moved stay attached and recorded.
                    Exit Sub
                End If
            Next
            CompteElements()
        End If
    End Sub

    ''' <summary>
    ''' Same index-step-back pattern as AjouterTout, over the attached list, and each detached
    ''' element goes back to the available list only when its tag matches the filter.
    ''' </summary>
    Private Sub RetirerTout()
        If Not _Bord Is Nothing AndAlso Not _Bord.HasValidation Then
            ' Récupération du demandeFacturation
            Dim dem As DemandeFacturation = Me.cmbFilterDemFact.GiveSelectedModel(Of DemandeFacturation)()
            Dim DemTAg As ElementTag = If(dem Is Nothing, New ElementTag(Me.ctlExerciceComptable.Annee, _Bord.Organisme, 0), New ElementTag(Me.ctlExerciceComptable.Annee, _Bord.Organisme, dem.IdDemandeFacturation))

            For I As Integer = 0 To _ElementsSelect.Count - 1
                If _ElementsSelect.Count = 0 Then Exit For
                Dim Elt As BaseBilanCvoElementAtm = _ElementsSelect.Item(I)
                ' Stops at the first reversed element whose OterReversementAtm fails; earlier
                ' detachments stay done and recorded.
                If Elt.EstReverseAtm AndAlso Not Elt.OterReversementAtm() Then
                    Exit Sub
                Else
                    AddToDirtyElements(CType(Elt, BaseBilanCvoElementAtm))
                    If DemTAg.IsSameTag(CType(Elt.Tag, ElementTag)) Then _ElementsDispo.Add(Elt)
                    If _ElementsSelect.Count = 1 Then Btn_Enregistrer.Focus()
                    _ElementsSelect.RemoveAt(I)
                    I -= 1
                End If
            Next
            Me.Btn_Enregistrer.Focus()
            CompteElements()
        End If
    End Sub


#End Region

    ''' <summary>
    ''' Clears and rebuilds the same fixed column set for both grids so their columns line up. After
    ''' date, label and campaign come five columns (count, UBE, HT, TVA, TTC) for each species
    ''' group, and then the totals.
    ''' </summary>
    Private Shared Sub CreateColums(ByRef dGrid As GallaTor.Winforms.Krypton.Controls.DataGridView)


        dGrid.Columns.Clear()
        CreateColumn(dGrid, "DatePiece", "Date", 70, True, True, "d", DataGridViewContentAlignment.MiddleCenter, False)
        CreateColumn(dGrid, "LibellePiece", "Libellé", 100, True, True, "", DataGridViewContentAlignment.MiddleCenter, True)
        CreateColumn(dGrid, "Campagne", "Campagne", 70, True, True, "", DataGridViewContentAlignment.MiddleCenter, True)

        ' Bovin
        CreateColumn(dGrid, "LibelleCvoBovinNombrePieces", "Bovin - Nb.", 75, False, True, "", DataGridViewContentAlignment.MiddleCenter, False)
        CreateColumn(dGrid, "LibelleCvoBovinUBE", "Bovin - UBE", 75, False, True, "", DataGridViewContentAlignment.MiddleRight, False)
        CreateColumn(dGrid, "LibelleCvoBovinHT", "Bovin - HT", 75, False, True, "", DataGridViewContentAlignment.MiddleRight, False)
        CreateColumn(dGrid, "LibelleCvoBovinTVA", "Bovin - TVA", 75, False, True, "", DataGridViewContentAlignment.MiddleRight, False)
        CreateColumn(dGrid, "LibelleCvoBovinTTC", "Bovin - TTC", 75, False, True, "", DataGridViewContentAlignment.MiddleRight, False)

        ' Ovin
        CreateColumn(dGrid, "LibelleCvoOvinNombrePieces", "Ovin - Nb.", 75, False, True, "", DataGridViewContentAlignment.MiddleCenter, False)
        CreateColumn(dGrid, "LibelleCvoOvinUBE", "Ovin - UBE", 75, False, True, "", DataGridViewContentAlignment.MiddleRight, False)
        CreateColumn(dGrid, "LibelleCvoOvinHT", "Ovin - HT", 75, False, True, "", DataGridViewContentAlignment.MiddleRight, False)
        CreateColumn(dGrid, "LibelleCvoOvinTVA", "Ovin - TVA", 75, False, True, "", DataGridViewContentAlignment.MiddleRight, False)
        CreateColumn(dGrid, "LibelleCvoOvinTTC", "Ovin - TTC", 75, False, True, "", DataGridViewContentAlignment.MiddleRight, False)
        ' Caprin
        CreateColumn(dGrid, "LibelleCvoCaprinNombrePieces", "Caprin - Nb.", 75, False, True, "", DataGridViewContentAlignment.MiddleCenter, False)
        CreateColumn(dGrid, "LibelleCvoCaprinUBE", "Caprin - UBE", 75, False, True, "", DataGridViewContentAlignment.MiddleRight, False)
        CreateColumn(dGrid, "LibelleCvoCaprinHT", "Caprin - HT", 75, False, True, "", DataGridViewContentAlignment.MiddleRight, False)
        CreateColumn(dGrid, "LibelleCvoCaprinTVA", "Caprin - TVA", 75, False, True, "", DataGridViewContentAlignment.MiddleRight, False)
        CreateColumn(dGrid, "LibelleCvoCaprinTTC", "Caprin - TTC", 75, False, True, "", DataGridViewContentAlignment.MiddleRight, False)

        ' Forfait O/C ( équivalent á caprin et ovin
        CreateColumn(dGrid, "LibelleCvoForfaitOCNombrePieces", "Forfait O/C - Nb.", 75, False, True, "", DataGridViewContentAlignment.MiddleCenter, False)
        CreateColumn(dGrid, "LibelleCvoForfaitOCUBE", "Forfait O/C - UBE", 75, False, True, "", DataGridViewContentAlignment.MiddleRight, False)
        CreateColumn(dGrid, "LibelleCvoForfaitOCHT", "Forfait O/C - HT", 75, False, True, "", DataGridViewContentAlignment.MiddleRight, False)
        CreateColumn(dGrid, "LibelleCvoForfaitOCTVA", "Forfait O/C - TVA", 75, False, True, "", DataGridViewContentAlignment.MiddleRight, False)
        CreateColumn(dGrid, "LibelleCvoForfaitOCTTC", "Forfait O/C - TTC", 75, False, True, "", DataGridViewContentAlignment.MiddleRight, False)

        ' Ovin - Caprin
        CreateColumn(dGrid, "LibelleCvoOvinCaprinNombrePieces", "OvinCaprin - Nb.", 75, False, True, "", DataGridViewContentAlignment.MiddleCenter, False)
        CreateColumn(dGrid, "LibelleCvoOvinCaprinUBE", "OvinCaprin - UBE", 75, False, True, "", DataGridViewContentAlignment.MiddleRight, False)
        CreateColumn(dGrid, "LibelleCvoOvinCaprinHT", "OvinCaprin - HT", 75, False, True, "", DataGridViewContentAlignment.MiddleRight, False)
        CreateColumn(dGrid, "LibelleCvoOvinCaprinTVA", "OvinCaprin - TVA", 75, False, True, "", DataGridViewContentAlignment.MiddleRight, False)
        CreateColumn(dGrid, "LibelleCvoOvinCaprinTTC", "OvinCaprin - TTC", 75, False, True, "", DataGridViewContentAlignment.MiddleRight, False)

        ' Equin
        CreateColumn(dGrid, "LibelleCvoEquinNombrePieces", "Equin - Nb.", 75, False, True, "", DataGridViewContentAlignment.MiddleCenter, False)
        CreateColumn(dGrid, "LibelleCvoEquinUBE", "Equin - UBE", 75, False, True, "", DataGridViewContentAlignment.MiddleRight, False)
        CreateColumn(dGrid, "LibelleCvoEquinHT", "Equin - HT", 75, False, True, "", DataGridViewContentAlignment.MiddleRight, False)
        CreateColumn(dGrid, "LibelleCvoEquinTVA", "Equin - TVA", 75, False, True, "", DataGridViewContentAlignment.MiddleRight, False)
        CreateColumn(dGrid, "LibelleCvoEquinTTC", "Equin - TTC", 75, False, True, "", DataGridViewContentAlignment.MiddleRight, False)

        ' Volaille
        CreateColumn(dGrid, "LibelleCvoVolailleNombrePieces", "Volaille - Nb.", 75, False, True, "", DataGridViewContentAlignment.MiddleCenter, False)
        CreateColumn(dGrid, "LibelleCvoVolailleUBE", "Volaille - UBE", 75, False, True, "", DataGridViewContentAlignment.MiddleRight, False)
        CreateColumn(dGrid, "LibelleCvoVolailleHT", "Volaille - HT", 75, False, True, "", DataGridViewContentAlignment.MiddleRight, False)
        CreateColumn(dGrid, "LibelleCvoVolailleTVA", "Volaille - TVA", 75, False, True, "", DataGridViewContentAlignment.MiddleRight, False)
        CreateColumn(dGrid, "LibelleCvoVolailleTTC", "Volaille - TTC", 75, False, True, "", DataGridViewContentAlignment.MiddleRight, False)

        ' Totaux
        CreateColumn(dGrid, "LibelleCvoTotalNombrePieces", "Total - Nb.", 75, False, True, "", DataGridViewContentAlignment.MiddleCenter, False)
        CreateColumn(dGrid, "LibelleCvoTotalUBE", "Total - UBE", 75, False, True, "", DataGridViewContentAlignment.MiddleRight, False)
        CreateColumn(dGrid, "LibelleCvoTotalHT", "Total - HT", 75, False, True, "", DataGridViewContentAlignment.MiddleRight, False)
        CreateColumn(dGrid, "LibelleCvoTotalTVA", "Total - TVA", 75, False, True, "", DataGridViewContentAlignment.MiddleRight, False)
        CreateColumn(dGrid, "LibelleCvoTotalTTC", "Total - TTC", 75, False, True, "", DataGridViewContentAlignment.MiddleRight, False)

    End Sub

#End Region

#Region " Evennements gestion du formulaire "

    ''' <summary>
    ''' Status-bar text shown when the base form starts a query.
    ''' </summary>
    Protected Overrides Sub BeginExecQueryAction(e As BeginExecQueryEventArgs)
        MyBase.BeginExecQueryAction(e)
        Me.StatusSetInfo(FormIcons.Loupe, "Recherche des éléments rattachables ...")
    End Sub

    ''' <summary>
    ''' Status-bar text shown when the base form starts loading data.
    ''' </summary>
    Protected Overrides Sub BeginLoadDataAction(e As BeginLoadDataEventArgs)
        MyBase.BeginLoadDataAction(e)
        Me.StatusSetInfo(FormIcons.Import, "Chargement des éléments rattachables ...")
    End Sub

    ''' <summary>
    ''' The demand list depends on the year, so the combo is rebuilt; that rebuild also reloads the
    ''' available list.
    ''' </summary>
    Private Sub ctlCampagne_AnneeChanged(sender As Object, e As EventArgs) Handles ctlExerciceComptable.AnneeChanged
        FillComboDemandeFacturationFilter()
    End Sub

    Private Sub cmbFilterDemFact_ValueChanged(sender As Object, e As EventArgs) Handles cmbFilterDemFact.ValueChanged
        ' Skipped while the combo is being refilled, since the fill already reloads once.
        If Not _IsLoadingFilterDemFact Then
            LoadElements(True)
        End If
    End Sub

    ''' <summary>
    ''' A change of current row alters whether the single-move buttons can act.
    ''' </summary>
    Private Sub dBind_RecusRattachees_CurrentChanged(sender As Object, e As EventArgs) Handles dBindElementsRattaches.CurrentChanged
        Me.MajAffiche()
    End Sub

    Private Sub dBindCommandesEnCours_CurrentChanged(sender As Object, e As EventArgs) Handles dBindElementsDispo.CurrentChanged
        Me.MajAffiche()
    End Sub

#End Region

    ''' <summary>
    ''' Snapshot of the fiscal year number, organism id and demand code, taken when the element was
    ''' tagged; it does not follow later changes to the controls.
    ''' </summary>
    Private NotInheritable Class ElementTag
        Public Sub New(exerciceCompta As Annee, org As Organisme, element As IElementBordereauAtm)
            Me.New(exerciceCompta, org, element.CodeDemandeFacturation)
        End Sub
        ''' <summary>
        ''' exerciceCompta and org are dereferenced directly, so both must be set.
        ''' </summary>
        Public Sub New(exerciceCompta As Annee, org As Organisme, cdDemandeFacturation As Integer)
            Me.ExerciceComptable = exerciceCompta.AnneeNumber
            Me.CodeOrganisme = org.IdOrganisme
            Me.CodeDemandeFacturation = cdDemandeFacturation
        End Sub
        Public ReadOnly Property ExerciceComptable As Integer
        Public ReadOnly Property CodeOrganisme As String
        Public ReadOnly Property CodeDemandeFacturation As Integer
        ''' <summary>
        ''' Vérifie unes demande de facturation du tag sont les mêmes. ( à 0 pour aucune demande )
        ''' </summary>
        ''' <param name="other">Le tag à vérifier.</param>
        ''' <remarks></remarks>
        Public Function IsSameTag(other As ElementTag) As Boolean
            If other Is Nothing Then Return False
            If Me.ExerciceComptable <> other.ExerciceComptable Then Return False
            If Me.CodeOrganisme <> other.CodeOrganisme Then Return False
            ' Only this tag's code of 0 acts as a wildcard; the other tag's code is not checked
            ' for 0. A filter of 0 matches an element with code 9, a filter of 7 does not, and a
            ' filter of 7 matches only code 7.
            If Me.CodeDemandeFacturation <> 0 And Me.CodeDemandeFacturation <> other.CodeDemandeFacturation Then Return False
            Return True
        End Function
    End Class
End Class
End Namespace
