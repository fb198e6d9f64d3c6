' Code-behind for a three-level pricing screen: the categories of the selected organisation, the
' references of the current category, and the tariffs of the current reference. Each level's
' binding source feeds the next. A change of current category reloads references, a change of
' current reference reloads tariffs, and every load ends by recounting rows for the status bar.
' Each grid has its own edit binding (dBind_ModifCategorie, dBind_ModifReference). It holds either
' a type, meaning nothing is being edited, or an object, in Add or Modif mode. The MajBoutons_*
' methods derive which fields and buttons are enabled from that binding and its mode.
Imports Lordaren.Facturation.Objets
Imports Lordaren.InterServices.Objets
Imports GallaTor.UI.Specialized
Imports GallaTor.Winforms.Krypton.Controls
Imports GallaTor.UI.Core
Imports GallaTor.Winforms.Core
Imports GallaTor.Objets.Core

Namespace Forms.Parametres
Partial Public NotInheritable Class [ParamTarif]
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

    ''' <summary>
    ''' Strikeout fonts are cached per grid with the base font they were built from, so
    ''' CellFormatting, which runs for every cell, reuses one Font instead of allocating a new one
    ''' each time.
    ''' </summary>
    Private _StrikeoutBaseFontCategorie As Font
    Private _StrikeoutFontCategorie As Font
    Private _StrikeoutBaseFontReference As Font
    Private _StrikeoutFontReference As Font

    ''' <summary>
    ''' Builds the strikeout font only when there is none yet or the grid's base font differs
    ''' (Font.Equals compares family, size and style). The previous derived font is disposed first,
    ''' so at most one derived font per grid stays alive. Both caches are passed ByRef so the
    ''' caller's fields are updated.
    ''' </summary>
    Private Shared Function GetStrikeoutFont(baseFont As Font, ByRef cachedBase As Font, ByRef cachedFont As Font) As Font
        If cachedFont Is Nothing OrElse Not baseFont.Equals(cachedBase) Then
            If cachedFont IsNot Nothing Then cachedFont.Dispose()
            cachedBase = baseFont
            cachedFont = New Font(baseFont, FontStyle.Strikeout)
        End If
        Return cachedFont
    End Function

    ''' <summary>
    ''' Only the derived strikeout fonts are disposed; the cached base fonts are the cell-style
    ''' fonts the grids passed in, held only as references.
    ''' </summary>
    Private Sub ParamTarif_StrikeoutFonts_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        If Me._StrikeoutFontCategorie IsNot Nothing Then Me._StrikeoutFontCategorie.Dispose()
        If Me._StrikeoutFontReference IsNot Nothing Then Me._StrikeoutFontReference.Dispose()
    End Sub

#Region "Impression de la liste des tarifs"

    Private Sub Btn_Imprimer_Click(sender As Object, e As System.EventArgs) Handles Btn_Imprimer.Click
        ' The print parameters take the selected organisation and today's date as the reference
        ' date for the tariff list.
        Dim _Params As New Lordaren.Facturation.Objets.ParamListeTarifs(Me.ctlOrg_Organisme.Organisme, Date.Today)
        ' The list of print categories starts with the AllCategorieArticle entry, so the print
        ' dialog always offers at least that choice.
        Dim _categoryList As New StringComboItemCollection From {
            {CategorieArticle.AllCategorieArticle.IdCategorie, CategorieArticle.AllCategorieArticle.LibelleCategorie, CategorieArticle.AllCategorieArticle}
        }
        Dim _orgCategories As CategorieArticleCollection = CategorieArticleCollection.Load(Me.ctlOrg_Organisme.Organisme)
        ' Load may return Nothing, for example when the organisation has no categories; the list
        ' then holds only the "all" entry.
        If _orgCategories IsNot Nothing Then
            For Each _item As CategorieArticle In _orgCategories
                _categoryList.Add(_item.IdCategorie, _item.LibelleCategorie, _item)
            Next
        End If
        ' Using disposes the print dialog once the modal ShowDialog returns.
        Using _Print As New Editions.PrintEtatParamListeTarifs(_Params, "Facturation - Impression des tarifs", _categoryList)
            _Print.ShowDialog(InitialFormPosition.CenterOnOwner, Me)
        End Using
    End Sub

#End Region

#Region "Comptage des tarifs (aprés modification du nombre des catégories actives et/ou références actives et/ou tarifs actifs)"

    Protected Overrides Sub OnCompteElements(e As EventArgs)
        MyBase.OnCompteElements(e)
        ' _Categories and _References hold everything loaded, while the binding sources hold only
        ' the rows left after the hide filter. Their difference is the hidden count. For example,
        ' 10 loaded categories with 7 shown gives "7 (+ 3 cachées)". A Nothing collection counts
        ' as 0.
        Dim _CategoriesCount As Int32 = If(_Categories Is Nothing, 0, _Categories.Count)
        Dim _ReferencesCount As Int32 = If(_References Is Nothing, 0, _References.Count)

        Dim _NbCatActives As Int32 = Me.dBind_Categorie.Count
        Dim _NbRefActives As Int32 = Me.dBind_Reference.Count

        Dim _NbCatCachees As Int32 = _CategoriesCount - _NbCatActives
        Dim _NbRefCachees As Int32 = _ReferencesCount - _NbRefActives

        MyBase.StatusSetInfo(FormIcons.Information, "Nb catégories : {0} (+ {1} cachées)   -   Nb type tarifs : {2} (+ {3} cachés)   -   Nb Tarifs : {4}",
                           False, _NbCatActives, _NbCatCachees, _NbRefActives, _NbRefCachees, dBind_Tarif.Count)
    End Sub

#End Region

#Region "Lecture des couches de données"

    ''' <summary>
    ''' Without an organisation, or when Load returns Nothing, the binding source is given the
    ''' CategorieArticle type so the grid keeps its columns but shows no rows.
    ''' </summary>
    Private Sub LoadCategories()
        Me._Categories = If(Me.ctlOrg_Organisme.Organisme Is Nothing, Nothing, CategorieArticleCollection.Load(Me.ctlOrg_Organisme.Organisme))
        If Me._Categories Is Nothing Then
            Me.dBind_Categorie.DataSource = GetType(CategorieArticle)
        Else
            ' With the box unchecked, a category is shown if it has an active reference or has
            ' never been used. Only categories that were used but have no active reference left
            ' are hidden. Both branches sort by IdCategorie.
            If Me.ckShowHiddenCategories.Checked Then
                'On remplit avec toutes les catégories. donc tous les articles????
                Me.dBind_Categorie.DataSource = Me._Categories.OrderBy(Function(c1) c1.IdCategorie).ToList
            Else
                'On filtre les catégories qui sont désactivées et non utilisées . donc avec aucun article actif!!!!!
                Me.dBind_Categorie.DataSource = Me._Categories.Where(
                        Function(c1) c1.PossedeReferenceActive Or Not c1.EstUtilise).OrderBy(Function(c2) c2.IdCategorie).ToList
            End If
        End If
        ' Recounting here keeps the status bar in step with the filter; binding-source changes
        ' also fire CurrentChanged, which cascades into LoadReferences.
        CompteElements()
    End Sub

    Private Sub LoadReferences()
        ' References are loaded for the current row of the category grid, so LoadCategories must
        ' have run first; with no current category the list is empty.
        Me._References = If(Me.dBind_Categorie.Current Is Nothing, Nothing, ReferenceArticleCollection.Load(DirectCast(Me.dBind_Categorie.Current, CategorieArticle)))
        Me.dBind_Reference.DataSource = Me._References
        If Me._References Is Nothing Then
            Me.dBind_Reference.DataSource = GetType(ReferenceArticle)
        Else
            ' Same rule as for categories: a reference is hidden only if it was used and has no
            ' active tariff left.
            If Me.ckShowHiddenReferences.Checked Then
                'On remplit avec toutes les références. donc tous les tarifs????
                Me.dBind_Reference.DataSource = Me._References.OrderBy(Function(r1) r1.IdReference).ToList
            Else
                'On filtre les références qui sont désactivées et non utilisées . donc avec aucun tarif actif!!!!!
                Me.dBind_Reference.DataSource = Me._References.Where(
                        Function(r1) r1.PossedeTarifActif Or Not r1.EstUtilise).OrderBy(Function(r2) r2.IdReference).ToList
            End If
        End If
        CompteElements()
    End Sub

    Private Sub LoadTarifs()
        ' Tariffs are loaded from the current reference without any hide filter, and the binding
        ' source may receive Nothing.
        Me._Tarifs = If(Me.dBind_Reference.Current Is Nothing, Nothing, TarifArticleCollection.Load(DirectCast(Me.dBind_Reference.Current, ReferenceArticle)))
        Me.dBind_Tarif.DataSource = Me._Tarifs
        CompteElements()
    End Sub

#End Region

#Region "Chargement des combos et valeurs des tarifs par défaut"

    Private Sub LoadCombos()
        ' The special-type combo gets RefFacturationDivers.Empty in front of the dictionary
        ' values, so a reference can be left without a special type. All items are then sorted by
        ' Ordre, so Empty appears wherever its Ordre puts it.
        Dim _enableEmptyValue As RefFacturationDiversCollection = RefFacturationDiversCollection.NewInstance()
        _enableEmptyValue.Add(RefFacturationDivers.Empty)
        _enableEmptyValue.AddRange(DictionarySpecialized.TypeSpecialReferenceArticleDictionary.NewInstance().Values)
        Dim _reflisttypeSpe As New RefDiversComboItemCollection
        For Each _item As RefFacturationDivers In _enableEmptyValue.OrderBy(Function(a) a.Ordre)
            _reflisttypeSpe.Add(_item)
        Next
        Me.cmbTypeSpecial.Initialize(_reflisttypeSpe)

        ' The billing-rhythm combo gets no empty entry, so only dictionary values can be chosen,
        ' sorted by Ordre.
        Dim _enabledRythmeFact As RefFacturationDiversCollection = RefFacturationDiversCollection.NewInstance()
        _enabledRythmeFact.AddRange(DictionarySpecialized.RythmeFacturationDictionary.NewInstance().Values)
        Dim _reflistrytheFact As New RefDiversComboItemCollection
        For Each _item As RefFacturationDivers In _enabledRythmeFact.OrderBy(Function(a) a.Ordre)
            _reflistrytheFact.Add(_item)
        Next
        Me.cmbRythmeFacturation.Initialize(_reflistrytheFact)
    End Sub

#End Region

#Region "Evènements des zones de Texte"

    ''' <summary>
    ''' Selecting the whole text on entry means typing replaces the amount, label or VAT rate
    ''' instead of appending to it.
    ''' </summary>
    Private Sub Txt_Enter(sender As Object, e As EventArgs) Handles Txt_MontantUnitHT.Enter, Txt_Libelle.Enter, Txt_TauxTVA.Enter
        Dim _txt As LabeledTextBox = DirectCast(sender, LabeledTextBox)
        _txt.SelectAll()
    End Sub

#End Region

#Region "Evènements sur les contrôles de filtre de la liste..."

    ''' <summary>
    ''' On change la liste des catégories lors du changement d'organisme
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ctlOrg_Organisme_OrganismeChanged(sender As Object, e As System.EventArgs) Handles ctlOrg_Organisme.OrganismeChanged
        Me.LoadCategories()
        ' _LastModifiedTarif is cleared so that the CurrentChanged handler for categories no
        ' longer alters a tariff from the previous organisation.
        Me.LoadCombos_Reference()
        _LastModifiedTarif = Nothing
    End Sub

    ''' <summary>
    ''' Lors du changement de la catégorie sélectionnée
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dBind_Categorie_CurrentChanged(sender As Object, e As System.EventArgs) Handles dBind_Categorie.CurrentChanged
        ' Any edit in progress on the previous category is dropped before the references of the
        ' new one are loaded.
        Me.Reset_ModifCategorie()
        ' A new reference needs at least one category to belong to.
        Me.Btn_NewReference.Enabled = Me._Categories IsNot Nothing AndAlso Me._Categories.Count > 0
        Me.LoadReferences()
        ' When a tariff was last modified, its analytic and budget account codes are cleared and
        ' its billing rhythm is set back to "P" once the category changes.
        If Me._LastModifiedTarif IsNot Nothing Then
            Me._LastModifiedTarif.CodeCompteAnalytique = Nothing
            Me._LastModifiedTarif.CodeCompteBudgetaire = Nothing
            Me._LastModifiedTarif.RythmeFacturation = "P"
        End If
    End Sub

    ''' <summary>
    ''' Lors du changement du type de Tarification pour la catégorie sélectionnée
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dBind_Reference_CurrentChanged(sender As Object, e As System.EventArgs) Handles dBind_Reference.CurrentChanged
        Me.Reset_ModifReference()
        ' Adding a tariff needs at least one visible reference in the list.
        Me.Btn_NewTarif.Enabled = Me.dBind_Reference.Count > 0
        Me.LoadTarifs()
    End Sub

#End Region

#Region "Evènements réalisés sur la grille des catégories"

    ''' <summary>
    ''' Lors du changement du tarif sélectionnée
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dBind_Tarif_CurrentChanged(sender As Object, e As System.EventArgs) Handles dBind_Tarif.CurrentChanged
        ' Changing the current tariff drops any tariff edit in progress and refreshes the status
        ' counts.
        Me.Reset_ModifTarif()
        Me.CompteElements()
    End Sub

    ''' <summary>
    ''' Formatage spécifique aux colonnes de la liste des catégories
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dGrid_CategorieArticle_CellFormatting(sender As Object, e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles dGrid_CategorieArticle.CellFormatting
        ' Header rows have a negative RowIndex and get no formatting.
        If e.RowIndex >= 0 Then
            Dim _cat As CategorieArticle = DirectCast(Me.dGrid_CategorieArticle.Rows(e.RowIndex).DataBoundItem, CategorieArticle)
            If _cat Is Nothing Then Return
            ' CellFormatting fires for each cell, so PossedeReferenceActive and EstUtilise are
            ' read once per row and cached against ObjectId until another row is formatted.
            If Me._CurrentDrawingCategorie Is Nothing OrElse _cat.ObjectId <> Me._CurrentDrawingCategorie.ObjectId Then
                'On a changé de ligne dans la datagridview, on remet à jour les caches de propriétés
                Me._CurrentDrawingCategorieActive = _cat.PossedeReferenceActive
                Me._CurrentDrawingCategorieIsUsed = _cat.EstUtilise
                Me._CurrentDrawingCategorie = _cat
            End If
            ' A category that was used but has no active reference is struck through. A category
            ' that was never used is drawn in red. Since strikeout requires "used", a row never
            ' gets both styles.
            If Not Me._CurrentDrawingCategorieActive And Me._CurrentDrawingCategorieIsUsed Then 'Aucune référence active mais la catégorie a été utilisée
                Dim _fnt As Font = GetStrikeoutFont(e.CellStyle.Font, Me._StrikeoutBaseFontCategorie, Me._StrikeoutFontCategorie)
                e.CellStyle.Font = _fnt
            End If
            If Not Me._CurrentDrawingCategorieIsUsed Then
                e.CellStyle.ForeColor = Drawing.Color.Red
            End If
        End If
    End Sub

    ''' <summary>
    ''' Pas exploitable actuellement...
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dGrid_CategorieArticle_DataError(sender As Object, e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles dGrid_CategorieArticle.DataError
        ' Only errors raised while displaying a cell are cancelled; errors from other contexts
        ' keep the event arguments unchanged.
        If e.Context = DataGridViewDataErrorContexts.Display Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Le double-click appelle le mode modification
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dGrid_CategorieArticle_DoubleClick(sender As Object, e As System.EventArgs) Handles dGrid_CategorieArticle.DoubleClick
        If Me.dBind_Categorie.Current Is Nothing Then
            Me.Reset_ModifCategorie()
        Else
            ' Editing works on a Copy, so changes typed in the edit fields do not reach the grid's
            ' object unless the copy is saved and the list reloaded; Effacer simply drops the
            ' copy.
            Me.dBind_ModifCategorie.DataSource = DirectCast(Me.dBind_Categorie.Current, CategorieArticle).Copy
            Me._Categorie_Mode = ModeMajObjet.Modif
        End If
        Me.MajBoutons_Categorie()
    End Sub

#End Region

#Region "Evènements réalisés sur les boutons correspondant à la grille des catégories"

    Private Sub Reset_ModifCategorie()
        ' Setting a type as DataSource empties the edit binding, so its Current becomes Nothing
        ' and MajBoutons_Categorie disables every edit field.
        Me.dBind_ModifCategorie.DataSource = GetType(CategorieArticle)
        Me._Categorie_Mode = ModeMajObjet.None
        MajBoutons_Categorie()
    End Sub

    ''' <summary>
    ''' Mise à jour des boutons et des zones de texte de la grille des catégories
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub MajBoutons_Categorie()
        ' Renewing all tariffs needs a selected organisation, whatever the edit state.
        If Me.ctlOrg_Organisme.Organisme Is Nothing Then
            Me.btnReconduireTout.Enabled = False
        Else
            Me.btnReconduireTout.Enabled = True
        End If
        ' No object in the edit binding means idle mode: only "new" is available.
        If Me.dBind_ModifCategorie.Current Is Nothing Then
            Me.Txt_IDCategorie.TextEnabled = False
            Me.Txt_LibCategorie.TextEnabled = False
            Me.Btn_EffacerCategorie.Enabled = False
            Me.Btn_AjouterCategorie.Enabled = False
            Me.Btn_ModifierCategorie.Enabled = False
            Me.Btn_SupprimerCategorie.Enabled = False
            Me.Btn_NewCategorie.Enabled = True
        Else
            Dim _cat As CategorieArticle = DirectCast(Me.dBind_ModifCategorie.Current, CategorieArticle)
            ' The identifier can be typed only in Add mode; in Modif mode it stays fixed.
            Me.Txt_IDCategorie.TextEnabled = Not (Me._Categorie_Mode = ModeMajObjet.Modif) '==> id non modifiable en modif
            Me.Txt_LibCategorie.TextEnabled = True
            Me.Btn_EffacerCategorie.Enabled = True
            Me.Btn_AjouterCategorie.Enabled = Me._Categorie_Mode = ModeMajObjet.Add
            Me.Btn_ModifierCategorie.Enabled = Me._Categorie_Mode = ModeMajObjet.Modif
            ' Delete is offered only for an existing category that has never been used; New stays
            ' disabled while an edit is open.
            Me.Btn_SupprimerCategorie.Enabled = (Me._Categorie_Mode = ModeMajObjet.Modif) And Not _cat.EstUtilise
            Me.Btn_NewCategorie.Enabled = False
        End If
    End Sub

    Private Sub Btn_NewCategorie_Click(sender As Object, e As EventArgs) Handles Btn_NewCategorie.Click
        If Me.ctlOrg_Organisme.Organisme IsNot Nothing Then
            ' A new category is tied to the selected organisation up front; nothing happens when
            ' none is selected.
            Dim _cat As New CategorieArticle() With {.Organisme = Me.ctlOrg_Organisme.Organisme}
            Me.dBind_ModifCategorie.DataSource = _cat
            Me._Categorie_Mode = ModeMajObjet.Add
            MajBoutons_Categorie()
        End If
    End Sub

    Private Sub Btn_EffacerCategorie_Click(sender As Object, e As EventArgs) Handles Btn_EffacerCategorie.Click
        Me.Reset_ModifCategorie()
    End Sub

    Private Sub Btn_AjouterCategorie_Click(sender As Object, e As EventArgs) Handles Btn_AjouterCategorie.Click
        Dim _newCategory As CategorieArticle = DirectCast(Me.dBind_ModifCategorie.Current, CategorieArticle)
        ' An edit binding that is empty or fails Validate cancels the edit without saving.
        If _newCategory Is Nothing OrElse Not _newCategory.Validate Then
            Me.Reset_ModifCategorie()
            Return
        End If
        ' The list is reloaded only when the save succeeds; the edit is cleared in either case.
        If _newCategory.SaveToDatabase Then Me.LoadCategories()
        Me.Reset_ModifCategorie()
    End Sub

    Private Sub Btn_ModifierCategorie_Click(sender As Object, e As EventArgs) Handles Btn_ModifierCategorie.Click
        Dim _updateCategory As CategorieArticle = DirectCast(Me.dBind_ModifCategorie.Current, CategorieArticle)
        If _updateCategory Is Nothing OrElse Not _updateCategory.Validate Then
            Me.Reset_ModifCategorie()
            Return
        End If
        If _updateCategory.SaveToDatabase Then Me.LoadCategories()
        Me.Reset_ModifCategorie()
    End Sub

    Private Sub Btn_SupprimerCategorie_Click(sender As Object, e As EventArgs) Handles Btn_SupprimerCategorie.Click
        Dim _categoryToDelete As CategorieArticle = DirectCast(Me.dBind_ModifCategorie.Current, CategorieArticle)
        ' If Delete returns False, the edit is dropped without saving. Otherwise the deletion is
        ' saved and, on success, the categories are reloaded.
        If _categoryToDelete Is Nothing OrElse Not _categoryToDelete.Delete Then
            Me.Reset_ModifCategorie()
            Return
        End If
        If _categoryToDelete.SaveToDatabase Then Me.LoadCategories()
        Me.Reset_ModifCategorie()
    End Sub

#End Region

#Region "Evènements réalisés sur la grille les types de tarification 'Tarif"

    ''' <summary>
    ''' For every category of the organisation, each reference whose ReconduireTarifAnneeSuivante
    ''' returns True is counted. A category counts as affected when it has at least one such
    ''' reference. For example, 3 references in one category plus 1 in another reports 4 products in
    ''' 2 categories.
    ''' </summary>
    Private Sub btnReconduireTout_Click(sender As Object, e As EventArgs) Handles btnReconduireTout.Click
        Dim _currentOrganisme As Organisme = Me.ctlOrg_Organisme.Organisme
        If _currentOrganisme Is Nothing Then Exit Sub
        Dim _TotalReferencesReconduites As Int32 = 0
        Dim _TotalCategoriesImpactees As Int32 = 0
        Dim _nbReconductionReferences As Int32
        Dim categories As CategorieArticleCollection = CategorieArticleCollection.Load(_currentOrganisme)
        ' A Nothing collection is reported with the same "nothing eligible" warning as a run that
        ' affects no category.
        If categories Is Nothing Then
            UserMessage.MessageWarning("Reconduction non réalisée.", "Aucun produit actif n'est éligible à la reconduction automatique du tarif sur l'année N+1.")
            Exit Sub
        Else
            CursorSetHourglass()
            For Each _cat As CategorieArticle In categories
                Dim _refs As ReferenceArticleCollection = ReferenceArticleCollection.Load(_cat)
                ' A category whose references load as Nothing is skipped and counts as not
                ' affected.
                If _refs Is Nothing Then
                    Continue For
                Else
                    _nbReconductionReferences = 0
                    For Each r As ReferenceArticle In _refs
                        If r.ReconduireTarifAnneeSuivante Then
                            _nbReconductionReferences += 1
                        End If
                    Next
                    If _nbReconductionReferences > 0 Then
                        _TotalCategoriesImpactees += 1
                        _TotalReferencesReconduites += _nbReconductionReferences
                    End If
                End If
            Next

            ' The three levels are reloaded top-down because each one loads from the Current of
            ' the level above; each edit binding is cleared after its level is refreshed. The
            ' hourglass cursor covers both the renewal loop and the reload.
            Me.LoadCategories()
            dBind_Categorie.ResetBindings(False)
            Me.Reset_ModifCategorie()
            Me.LoadReferences()
            dBind_Reference.ResetBindings(False)
            Me.Reset_ModifReference()
            Me.LoadTarifs()
            dBind_Tarif.ResetBindings(False)
            Me.Reset_ModifTarif()
            CursorSetDefaut()

            If _TotalCategoriesImpactees = 0 Then
                UserMessage.MessageWarning("Reconduction non réalisée.", "Aucun produit actif n'est éligible à la reconduction automatique du tarif sur l'année N+1.")
            Else
                UserMessage.MessageInformation("Reconduction terminée.", "La reconduction automatique du tarif sur l'année N+1 a été réalisée pour {0} produit(s) dans {1} catégorie(s).", _TotalReferencesReconduites, _TotalCategoriesImpactees)
            End If
        End If

    End Sub

    Private Sub RedrawCurrentCategorie()
        ' ResetBindings(True) forces the grid to redraw its rows and reread their formatting; the
        ' saved Position is then restored so the same category stays selected.
        Dim _p As Int32 = Me.dBind_Categorie.Position
        Me.dBind_Categorie.ResetBindings(True)
        Me.dBind_Categorie.Position = _p
    End Sub

    Private Sub ckShowHiddenCategories_CheckedChanged(sender As Object, e As EventArgs) Handles ckShowHiddenCategories.CheckedChanged
        ' Checking the box during form loading does not trigger a load; it only reloads once
        ' _FormLoaded is set.
        If Me._FormLoaded Then
            Me.LoadCategories()
        End If
    End Sub

#End Region

#Region "Evènements réalisés sur la grille des types de tarification 'Référence'"

    ''' <summary>
    ''' Formatage spécifique aux colonnes de la liste des références
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dGrid_ReferenceArticle_CellFormatting(sender As Object, e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles dGrid_ReferenceArticle.CellFormatting
        ' Same per-row caching as in the category grid, keyed on the reference's ObjectId.
        If e.RowIndex >= 0 Then
            Dim _ref As ReferenceArticle = DirectCast(Me.dGrid_ReferenceArticle.Rows(e.RowIndex).DataBoundItem, ReferenceArticle)
            If _ref Is Nothing Then Return
            If Me._CurrentDrawingReference Is Nothing OrElse _ref.ObjectId <> Me._CurrentDrawingReference.ObjectId Then
                'On a changé de ligne dans la datagridview, on remet à jour les caches de propriétés
                Me._CurrentDrawingReferenceActive = _ref.PossedeTarifActif
                Me._CurrentDrawingReferenceIsUsed = _ref.EstUtilise
                Me._CurrentDrawingReference = _ref
            End If
            ' Used but without an active tariff gives strikeout; never used gives red text. The
            ' font cache is separate from the category grid's, since the two grids may use
            ' different base fonts.
            If Not Me._CurrentDrawingReferenceActive And Me._CurrentDrawingReferenceIsUsed Then 'Aucun tarif actif mais la référence a été utilisée
                Dim _fnt As Font = GetStrikeoutFont(e.CellStyle.Font, Me._StrikeoutBaseFontReference, Me._StrikeoutFontReference)
                e.CellStyle.Font = _fnt
            End If
            If Not Me._CurrentDrawingReferenceIsUsed Then
                e.CellStyle.ForeColor = Drawing.Color.Red
            End If
        End If
    End Sub

    ''' <summary>
    ''' Pas exploitable actuellement...
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dGrid_ReferenceArticle_DataError(sender As Object, e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles dGrid_ReferenceArticle.DataError
        ' Only display-context errors are cancelled, as in the category grid.
        If e.Context = DataGridViewDataErrorContexts.Display Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Le double-click appelle le mode modification
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dGrid_ReferenceArticle_DoubleClick(sender As Object, e As System.EventArgs) Handles dGrid_ReferenceArticle.DoubleClick
        If Me.dBind_Reference.Current Is Nothing Then
            Me.Reset_ModifReference()
        Else
            'On se place sur la référence sélectionnée dans la grid pour passer en modif
            Me.dBind_ModifReference.DataSource = DirectCast(Me.dBind_Reference.Current, ReferenceArticle).Copy
            ' The Modif mode on a copy locks the identifier and enables Modifier, and Supprimer
            ' when the reference is unused.
            Me._Reference_Mode = ModeMajObjet.Modif
        End If
        Me.MajBoutons_Reference()
    End Sub

#End Region

#Region "Evènements réalisés sur les boutons correspondant à la grille des références"

    ''' <summary>
    ''' Remise à zéro du ModifReference et mise à jour des boutons
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Reset_ModifReference()
        ' Clearing to a type empties the edit binding, so MajBoutons_Reference returns to idle
        ' mode.
        Me.dBind_ModifReference.DataSource = GetType(ReferenceArticle)
        Me._Reference_Mode = ModeMajObjet.None
        MajBoutons_Reference()
    End Sub

    ''' <summary>
    ''' Mise à jour des boutons et des zones de texte de la grille des types de tarification 'Tarif '
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub MajBoutons_Reference()
        ' Renewing a single category needs a current category in the grid.
        If Me.dBind_Categorie.Current Is Nothing Then
            Me.btnReconduireCategorie.Enabled = False
        Else
            Me.btnReconduireCategorie.Enabled = True
        End If
        If Me.dBind_ModifReference.Current Is Nothing Then
            Me.Txt_IDReference.TextEnabled = False
            Me.Txt_LibReference.TextEnabled = False
            Me.cmbTypeSpecial.ListeEnabled = False
            Me.txtCodeExterne.TextEnabled = False
            Me.cmbOffreService.ListeEnabled = False
            Me.txtRefFournisseur.TextEnabled = False
            Me.Btn_EffacerReference.Enabled = False
            Me.Btn_AjouterReference.Enabled = False
            Me.Btn_ModifierReference.Enabled = False
            Me.Btn_SupprimerReference.Enabled = False
            ' In idle mode, New is available only when at least one category is loaded.
            Me.Btn_NewReference.Enabled = Me._Categories IsNot Nothing AndAlso Me._Categories.Count > 0
        Else
            Dim _cat As ReferenceArticle = DirectCast(Me.dBind_ModifReference.Current, ReferenceArticle)
            Me.Txt_IDReference.TextEnabled = Not (Me._Reference_Mode = ModeMajObjet.Modif) ' Id non modifiable en mode MODIF
            Me.Txt_LibReference.TextEnabled = True
            Me.cmbTypeSpecial.ListeEnabled = True
            Me.txtCodeExterne.TextEnabled = True
            Me.cmbOffreService.ListeEnabled = True
            Me.txtRefFournisseur.TextEnabled = True
            Me.Btn_EffacerReference.Enabled = True
            Me.Btn_AjouterReference.Enabled = Me._Reference_Mode = ModeMajObjet.Add
            Me.Btn_ModifierReference.Enabled = Me._Reference_Mode = ModeMajObjet.Modif
            ' Deletion is allowed only in Modif mode on a reference that has never been used.
            Me.Btn_SupprimerReference.Enabled = (Me._Reference_Mode = ModeMajObjet.Modif) And Not _cat.EstUtilise
            Me.Btn_NewReference.Enabled = False
        End If
    End Sub

    Private Sub Btn_NewReference_Click(sender As Object, e As EventArgs) Handles Btn_NewReference.Click
        ' The new reference is attached to the current category, so an organisation and a current
        ' category are both required.
        If Me.ctlOrg_Organisme.Organisme IsNot Nothing AndAlso Me.dBind_Categorie.Current IsNot Nothing Then
            Dim _ref As New ReferenceArticle() With {.Categorie = DirectCast(Me.dBind_Categorie.Current, CategorieArticle)}
            Me.dBind_ModifReference.DataSource = _ref
            Me._Reference_Mode = ModeMajObjet.Add
            MajBoutons_Reference()
        End If
    End Sub

    Private Sub Btn_EffacerReference_Click(sender As Object, e As EventArgs) Handles Btn_EffacerReference.Click
        Me.Reset_ModifReference()
    End Sub

    Private Sub Btn_AjouterReference_Click(sender As Object, e As EventArgs) Handles Btn_AjouterReference.Click
        ' TryCast yields Nothing when the edit binding holds no ReferenceArticle, which falls into
        ' the cancel branch.
        Dim _newReference As ReferenceArticle = TryCast(Me.dBind_ModifReference.Current, ReferenceArticle)
        If _newReference Is Nothing OrElse Not _newReference.Validate Then
            Me.Reset_ModifReference()
            Return
        End If
        ' The references are reloaded only after a successful save; the edit is cleared either
        ' way.
        If _newReference.SaveToDatabase Then Me.LoadReferences()
        Me.Reset_ModifReference()
        ' A new reference can change whether the category has an active reference, so the category
        ' grid is redrawn to update its strikeout and colour.
        RedrawCurrentCategorie()
    End Sub

#End Region

End Class
End Namespace
