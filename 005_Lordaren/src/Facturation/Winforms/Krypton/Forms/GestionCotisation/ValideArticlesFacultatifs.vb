' This form adds or removes the optional articles on cotisations, one by one from barcode
' readings, by double-click, or on every listed cotisation at once. The user picks an organisme,
' year, species and cotisation type, then locks that choice to load the matching cotisations into
' the grid. Any change of organisme, year or species goes through LoadTypeCotisation, which
' refills the type combo and calls MajAffiche. MajAffiche enables or disables the controls
' according to _ModeLocked and the selected type. Each cotisation that is changed is saved to the
' database and reloaded straight away, so the grid shows the stored totals.
Imports GallaTor
Imports GallaTor.Extensions
Imports GallaTor.Winforms.Krypton
Imports GallaTor.Objets
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports GallaTor.UI.Core
Imports GallaTor.UI.Specialized
Imports GallaTor.Winforms.Krypton.Controls
Imports GallaTor.Winforms.Krypton.Forms
Imports Lordaren.Elevage.Core
Imports Lordaren.Elevage.Winforms.Krypton.Controls.Elevage.Detaillants
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Objets.DictionarySpecialized
Imports Lordaren.Facturation.Objets.References
Imports Lordaren.InterServices.Objets.References
Imports Lordaren.Winforms.Krypton.Controls

Namespace Facturation.Winforms.Krypton.Forms.GestionCotisation
''' <summary>
''' Relies on BaseForm for the progress bar, status line, cursor and CompteElements helpers used in
''' the handlers below.
''' </summary>
Public NotInheritable Class ValideArticlesFacultatifs
    Inherits BaseForm

#Region "Constructeurs"

    Public Sub New()

        ' Cet appel est requis par le concepteur de fenêtres.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        _IsProcessingCodeBarre = False

    End Sub

#End Region

#Region "Champs privés"

    ''' <summary>
    ''' Cotisations loaded for the locked type and bound to dBindCotisations. It is Nothing while
    ''' unlocked, or when the load returns Nothing.
    ''' </summary>
    Private _ValidCotisations As CotisationForValidationFacultatifCollection
    ''' <summary>
    ''' True from Btn_ValiderMode until Btn_ChangerMode. It freezes the search criteria and enables
    ''' the add/remove actions.
    ''' </summary>
    Private _ModeLocked As Boolean

    ''' <summary>
    ''' Re-entry guard for CheckCode. A call that arrives while one is still running returns at
    ''' once, whether it comes from the other text box handler or from events pumped by
    ''' Application.DoEvents.
    ''' </summary>
    Private _IsProcessingCodeBarre As Boolean

#End Region

#Region "Evènements gérés"

    Private Sub For_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ctlAnnee.FillAnnees(2004)

        ' The species list comes from the values of CotisationEspeceDictionary, wrapped as
        ' RefFacturationDivers combo items.
        Dim espece As CotisationEspeceDictionary = CotisationEspeceDictionary.NewInstance()
        Dim collespeces As New RefDiversComboItemCollection

        For Each espe As RefFacturationDivers In RefFacturationDiversCollection.NewInstance(espece.Values)
            collespeces.Add(espe)
        Next

        cmbEspece.Initialize(collespeces)
        ' Nothing is loaded yet, so Btn_ValiderMode stays disabled until a cotisation type is
        ' selected.
        Me.MajAffiche()
    End Sub

    Private Sub dGrid_Cotisations_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles dGrid_Cotisations.DoubleClick

        ' Double-click only acts in locked mode and toggles the current row's cotisation. It saves
        ' the change at once, then reloads so the row shows database values, and ResetCurrentItem
        ' repaints only that row.
        If _ModeLocked Then

            Dim cotisation As CotisationForValidationFacultatif = TryCast(Me.dBindCotisations.Current, CotisationForValidationFacultatif)

            If cotisation IsNot Nothing Then

                If cotisation.ArticlesFacultatifsSelectionnes Then
                    cotisation.OterArticlesFacultatifs()
                Else
                    cotisation.AjouteArticlesFacultatifs()
                End If

                cotisation.SaveToDatabase()
                cotisation.Reload()
                Me.dBindCotisations.ResetCurrentItem()
                Me.CompteElements()

            End If

        End If

    End Sub

    Private Sub dGrid_Cotisations_CellFormatting(ByVal sender As Object, _
                                                 ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles dGrid_Cotisations.CellFormatting
        ' Negative indexes belong to header cells, which have no bound item.
        If Not e.ColumnIndex < 0 And Not e.RowIndex < 0 Then

            Dim cotisation As CotisationForValidationFacultatif = Me.dGrid_Cotisations.Rows(e.RowIndex).DataBoundItem

            ' Columns 3 and 4 are chosen by position, so reordering the grid columns moves the
            ' green highlight onto other data.
            If cotisation IsNot Nothing AndAlso (e.ColumnIndex = 3 Or e.ColumnIndex = 4) Then

                If cotisation.ArticlesFacultatifsSelectionnes Then
                    e.CellStyle.ForeColor = Drawing.Color.FromArgb(0, 102, 0)
                    e.CellStyle.SelectionForeColor = Drawing.Color.FromArgb(0, 255, 0)
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Any key pressed in the grid sends focus back to the barcode box and clears it, so the next
    ''' reading lands there.
    ''' </summary>
    Private Sub dGrid_Cotisations_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dGrid_Cotisations.KeyDown
        Me.txtLectureCodeBarre.Text = String.Empty
        Me.txtLectureCodeBarre.Focus()
    End Sub

    Private Sub Btn_Fermer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_Fermer.Click
        Me.Close()
    End Sub

    Private Sub Btn_ValiderMode_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_ValiderMode.Click
        ' Locks before loading. LoadCotisations calls MajAffiche again once the list exists, which
        ' is what enables btnTraiterTout.
        _ModeLocked = True
        Me.MajAffiche()
        Me.LoadCotisations()

        ' An empty result unlocks the form through the same handler as the change-mode button.
        If Me.dBindCotisations.Count = 0 Then
            UserMessage.MessageInformation("Aucune cotisation trouvée !", "La recherche s'est terminée et aucune cotisation ne répondant aux critères n'a été trouvée.")
            Me.Btn_ChangerMode_Click(Me, New System.EventArgs)
        Else
            Me.txtLectureCodeBarre.Text = String.Empty
            Me.txtLectureCodeBarre.Focus()
        End If

    End Sub

    Private Sub Btn_ChangerMode_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_ChangerMode.Click
        _ValidCotisations = Nothing
        ' Setting a Type as DataSource empties the grid without binding a list.
        Me.dBindCotisations.DataSource = GetType(FactureValidationForBordereau)
        _ModeLocked = False
        Me.MajAffiche()
        Me.txtLectureCodeBarre.Text = String.Empty
    End Sub

    Private Sub btnTraiterTout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnTraiterTout.Click

        ' Bulk processing needs locked mode and a non-empty loaded list.
        If _ModeLocked AndAlso _ValidCotisations IsNot Nothing AndAlso _ValidCotisations.Count <> 0 Then

            Dim msg As String = "ajouter"

            If Me.ck_ModeOterFacultatifs.Checked Then
                msg = "ôter"
            End If

            If UserMessage.MessageQuestion(MessageQuestionType.YesNo, "Traitement de masse de articles facultatifs", _
                                           "Attention, vous allez " & msg & " les articles facultatifs sur l'ensemble des cotisations listées dans le tableau ci-dessous." & _
                                           Environment.NewLine & "Etes-vous sûr de vouloir lancer ce traitement ?") = UserMessageResponse.No Then Exit Sub


            ' The progress maximum is the count and i starts at 1, so with 3 cotisations the bar
            ' takes the values 1, 2 and 3.
            Me.ProgressBarInitialize(_ValidCotisations.Count())
            Dim i As Int32 = 1

            For Each cot As CotisationForValidationFacultatif In _ValidCotisations

                Me.StatusSetInfo(FormIcons.Processing, "Traitement de la cotisation n°{0} en cours ...", cot.IdComplementCotisation)
                Me.ProgressBarSetValue(i)

                ' The loop adds when the add box is checked and otherwise removes. A cotisation
                ' already in the target state is left unchanged but is still saved and reloaded.
                If Me.ck_ModeAjouterFacultatifs.Checked Then
                    If Not cot.ArticlesFacultatifsSelectionnes Then
                        cot.AjouteArticlesFacultatifs()
                    End If
                Else
                    If cot.ArticlesFacultatifsSelectionnes Then
                        cot.OterArticlesFacultatifs()
                    End If
                End If

                cot.SaveToDatabase()
                cot.Reload()

                i = i + 1

            Next

            Me.ProgressBarReset()
            Me.StatusClearInfo()
            ' All rows may have changed, so every binding is refreshed; False keeps the schema
            ' unchanged.
            Me.dBindCotisations.ResetBindings(False)
            Me.CompteElements()

        End If

    End Sub


    Private Sub cmbEspece_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbEspece.ValueChanged
        Me.LoadTypeCotisation()
    End Sub


    Private Sub cmbTypeCotisation_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbTypeCotisation.ValueChanged

        ' On a new type, the mode defaults to removal when the type has an optional article active
        ' by default, and to adding otherwise.
        Dim tc As TypeCotisation = cmbTypeCotisation.SelectedModel

        If tc IsNot Nothing Then
            If tc.Articles.HasArticleFacultatifActiveDefaut Then
                Me.ck_ModeOterFacultatifs.Checked = True
            Else
                Me.ck_ModeAjouterFacultatifs.Checked = True
            End If

            Me.MajAffiche()
        End If

    End Sub

    Private Sub ctlAnnee_AnneeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlAnnee.AnneeChanged
        ' Year, organisme and species changes all rebuild the type list against the current
        ' criteria.
        Me.LoadTypeCotisation()
    End Sub

    Private Sub ctlOrganisme_OrganismeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlOrganisme.OrganismeChanged
        Me.LoadTypeCotisation()
    End Sub

#End Region

#Region "Methodes privées"

    Private Sub MajAffiche()

        Dim tc As TypeCotisation = cmbTypeCotisation.SelectedModel

        ' Search criteria are editable only while unlocked; the action controls work only while
        ' locked.
        ctlOrganisme.Enabled = Not _ModeLocked

        ctlAnnee.ListeEnabled = Not _ModeLocked
        cmbEspece.ListeEnabled = Not _ModeLocked
        cmbTypeCotisation.ListeEnabled = Not _ModeLocked

        ' Validating needs the unlocked state and a selected type.
        Me.Btn_ValiderMode.Enabled = Not _ModeLocked And tc IsNot Nothing
        Me.Btn_ChangerMode.Enabled = _ModeLocked
        Me.ck_ModeOterFacultatifs.Enabled = _ModeLocked
        Me.ck_ModeAjouterFacultatifs.Enabled = _ModeLocked
        Me.txtLectureCodeBarre.TextEnabled = _ModeLocked

        ' Without a type, the barcode box accepts 1 character; with one, it accepts 255.
        Me.txtLectureCodeBarre.MaxLength = If(tc Is Nothing, 1, 255)

        ' The bulk button also stays off until a non-empty list is loaded.
        If _ValidCotisations Is Nothing OrElse _ValidCotisations.Count = 0 Then
            Me.btnTraiterTout.Enabled = False
        Else
            Me.btnTraiterTout.Enabled = _ModeLocked
        End If

        Me.CompteElements()

    End Sub

    ''' <summary>
    ''' The type combo is filled only when year, organisme and species are all set. Only types with
    ''' optional articles are kept, and the first one is selected.
    ''' </summary>
    Private Sub LoadTypeCotisation()

        If Me.ctlAnnee.Annee IsNot Nothing AndAlso Me.ctlOrganisme.Organisme IsNot Nothing Then

            Dim espece As RefFacturationDivers = TryCast(cmbEspece.SelectedModel, RefFacturationDivers)

            Dim typecots As TypeCotisationCollection

            If espece IsNot Nothing Then

                ' Types are loaded by the species ValRef, year and organisme, then filtered on
                ' AvecArticleFacultatif.
                typecots = TypeCotisationCollection.Load(espece.ValRef, Me.ctlAnnee.Annee, Me.ctlOrganisme.Organisme)

                Dim comboItems As IntegerComboItemCollection = New IntegerComboItemCollection

                For Each typecot As TypeCotisation In TypeCotisationCollection.NewInstance( _
                    typecots.Where(Function(ty) ty.AvecArticleFacultatif))

                    comboItems.Add(typecot.IdTypeCotisation, typecot.Libelle, typecot)

                Next

                ' comboItems is always created above, so the count is the test that decides. With
                ' no matching type, the code falls through to Clear.
                If comboItems IsNot Nothing AndAlso comboItems.Count <> 0 Then

                    cmbTypeCotisation.Initialize(comboItems)
                    cmbTypeCotisation.SelectFirstItem()

                    Me.CompteElements()

                    Me.MajAffiche()

                    ' Leaves before the fallback that clears the combo.
                    Exit Sub

                End If

            End If

        End If

        cmbTypeCotisation.Clear()
        Me.MajAffiche()

    End Sub

    Private Sub LoadCotisations()

        Dim tc As TypeCotisation = cmbTypeCotisation.SelectedModel

        If tc IsNot Nothing Then

            ' Actions are reset before a new load.
            Me.ResetActions()

            ' BaseForm's event handler is passed to the load. The BeginExecQueryAction and
            ' BeginLoadDataAction overrides below set the status text for the query and loading
            ' phases.
            _ValidCotisations = CotisationForValidationFacultatifCollection.Load(tc, AddressOf Me.HandleBaseFormEvents)

            If _ValidCotisations Is Nothing Then
                Me.dBindCotisations.DataSource = GetType(FactureValidationForBordereau)
            Else
                ' Every item is unselected before binding.
                _ValidCotisations.SelectNone()
                Me.dBindCotisations.DataSource = _ValidCotisations
            End If

            Me.MajAffiche()

        End If

    End Sub

    Protected Overrides Sub OnCompteElements(ByVal e As System.EventArgs)

        MyBase.OnCompteElements(e)

        ' The status line shows the number of bound cotisations after the base count is done.
        Me.StatusSetInfo(FormIcons.Information, "Nb cotisations : {0}", Me.dBindCotisations.Count)

    End Sub

    Protected Overrides Sub BeginExecQueryAction(ByVal e As GallaTor.Data.BeginExecQueryEventArgs)

        MyBase.BeginExecQueryAction(e)

        Me.StatusSetInfo(FormIcons.Loupe, "Recherche des cotisations ...")

    End Sub

    Protected Overrides Sub BeginLoadDataAction(ByVal e As GallaTor.Data.BeginLoadDataEventArgs)

        MyBase.BeginLoadDataAction(e)

        Me.StatusSetInfo(FormIcons.Import, "Chargement des cotisations ...")

    End Sub

    Private Sub txtLectureCodeBarre_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLectureCodeBarre.LostFocus
        ' Leaving the box also validates a pending reading.
        Me.CheckCode()
    End Sub

    Private Sub txtLectureCodeBarre_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtLectureCodeBarre.KeyDown
        ' Enter or Tab ends a reading. Handled stops the text box from processing the key further.
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Tab Then
            e.Handled = True
            Me.CheckCode()
        End If
    End Sub

    ''' <summary>
    ''' Checks a barcode reading against the locked type and the loaded list, applies the current
    ''' add/remove mode to the matching cotisation, and saves it. Every failure jumps to
    ''' FinErrorMsg, which shows the message and resets the box.
    ''' </summary>
    Private Sub CheckCode()

        ' Blank input or a reading already in progress returns without touching the guard flag.
        If String.IsNullOrWhiteSpace(Me.txtLectureCodeBarre.Text) OrElse _IsProcessingCodeBarre Then Exit Sub

        _IsProcessingCodeBarre = True

        Dim cd As New CodeBarreCotisationElements

        Dim currenttc As TypeCotisation = cmbTypeCotisation.SelectedModel

        ' The empty CodeBarreCotisationElements created above only carries this error; on the
        ' normal path it is replaced by the parse result.
        If currenttc Is Nothing Then
            cd.ErrorMessage = "Le type de cotisation courant n'est pas correctement configuré."
            GoTo FinErrorMsg
        End If

        Me.CursorSetHourglass()

        cd = CodeBarreCotisationHelper.ParseSequenceCodeBarre(Me.txtLectureCodeBarre.Text)

        If Not cd.HasError Then
            ' A barcode for another type names that type's organisme and label when the type
            ' exists, and reports an unknown category otherwise.
            If cd.CodeTypeCotisation <> currenttc.IdTypeCotisation Then
                cd.ErrorMessage = If(TypeCotisation.TypeCotisationExists(cd.CodeTypeCotisation), _
                                "Le code barre saisi correspond à une autre catégorie de cotisation, à savoir : {0} <{1}>.".ToFormatInvariant( _
                                TypeCotisation.GetTypeCotisation(cd.CodeTypeCotisation).Organisme.LibelleCourt, _
                                TypeCotisation.GetTypeCotisation(cd.CodeTypeCotisation).Libelle), _
                                "Le code barre saisi correspond à une catégorie de cotisation inconnue.")

            Else
                ' Cotisations are matched by FactureNumeroOrdre among the loaded ones only, so
                ' paid or cancelled ones not in the list give the "no cotisation" message.
                Dim query As IEnumerable(Of CotisationForValidationFacultatif) = _
                    _ValidCotisations.Where(Function(c) c.FactureNumeroOrdre = cd.FactureNumeroOrdre).Select(Function(c) c)
                'Charger la cotisation
                If Not query.Any Then
                    cd.ErrorMessage = ("Le code barre saisi (cotisation n°{0:D5}) " & _
                                       "ne correspond à aucune cotisation en attente de validation. Cette cotisation est peut-être déjà payée ou annulée.").ToFormatInvariant( _
                                       cd.FactureNumeroOrdre)
                Else
                    ' The first match is used. The barcode's amounts must still equal the current
                    ' totals: Montant3 is checked against the total without optional articles, and
                    ' Montant2 against the optional-only total. A cotisation whose amounts changed
                    ' since the barcode was made is rejected.
                    Dim cot As CotisationForValidationFacultatif = query.ElementAtOrDefault(0)

                    'Vérifier si le montant obligatoire correspond toujours au montant obligatoire stocké dans le code barre

                    If cot.TotalTtcSansFacultatif <> cd.Montant3 Then
                        ' In the format, {0} is the barcode amount, {2} the current amount and {1}
                        ' the cotisation number.
                        cd.ErrorMessage = ("Le montant obligatoire stocké dans code barre saisi ({0:C2}) ne correspond pas au montant obligatoire actuel ({2:C2}) de la cotisation n°{1:D5}.").ToFormat( _
                                           cd.Montant3, cd.FactureNumeroOrdre, cot.TotalTtcSansFacultatif)
                    ElseIf cot.TotalTtcFacultatifSeul <> cd.Montant2 Then
                        cd.ErrorMessage = ("Le montant facultatif stocké dans code barre saisi ({0:C2}) ne correspond pas au montant facultatif actuel ({2:C2}) de la cotisation n°{1:D5}.").ToFormat( _
                                           cd.Montant2, cd.FactureNumeroOrdre, cot.TotalTtcFacultatifSeul)
                    Else

                        ' A cotisation already in the requested state is an error rather than a
                        ' silent no-op.
                        If Me.ck_ModeAjouterFacultatifs.Checked Then
                            If cot.ArticlesFacultatifsSelectionnes Then
                                cd.ErrorMessage = ("Les articles facultatifs de la cotisation n°{0:D5} ont déjà été validés.").ToFormat( _
                                                   cd.FactureNumeroOrdre)
                                GoTo FinErrorMsg
                            End If
                            cot.AjouteArticlesFacultatifs()
                        End If

                        If Me.ck_ModeOterFacultatifs.Checked Then
                            If Not cot.ArticlesFacultatifsSelectionnes Then
                                cd.ErrorMessage = ("Les articles facultatifs de la cotisation n°{0:D5} sont déjà désactivés.").ToFormat( _
                                                   cd.FactureNumeroOrdre)
                                GoTo FinErrorMsg
                            End If
                            cot.OterArticlesFacultatifs()
                        End If

                        ' Saved and reloaded so the totals checked by the next reading of this
                        ' cotisation are the stored ones.
                        cot.SaveToDatabase()
                        cot.Reload()

                        ' Moves the grid to the changed cotisation's row and repaints it. A result
                        ' of -1 means it is not in the list, and the position is left unchanged.
                        Dim RowIndex As Integer = _ValidCotisations.FindObjectIndexByDatabasePrimaryKey(cot.IdComplementCotisation)

                        If RowIndex <> -1 Then
                            dBindCotisations.Position = RowIndex
                            dBindCotisations.ResetCurrentItem()
                        End If

                        CompteElements()

                        CursorSetDefaut()

                        txtLectureCodeBarre.Text = String.Empty

                        If Not txtLectureCodeBarre.Focused Then
                            txtLectureCodeBarre.Focus()
                        End If

                        ' The flag must be cleared on this success exit as well as after
                        ' FinErrorMsg, or every later reading would be ignored.
                        _IsProcessingCodeBarre = False

                        Exit Sub

                    End If
                End If

            End If
        End If

' Shared error path, reached by GoTo or by falling through any failed check. cd.ErrorMessage holds
' the reason.
FinErrorMsg:

        ' Pending events are processed before the modal error box opens.
        Application.DoEvents()

        UserMessage.MessageCritical("Lecture Code Barre non valide !", cd.ErrorMessage)

        Me.CompteElements()
        Me.CursorSetDefaut()
        Me.txtLectureCodeBarre.Text = String.Empty

        If Not txtLectureCodeBarre.Focused Then
            txtLectureCodeBarre.Focus()
        End If

        ' Releases the guard so the next reading is processed.
        _IsProcessingCodeBarre = False

    End Sub

#End Region

End Class
End Namespace
