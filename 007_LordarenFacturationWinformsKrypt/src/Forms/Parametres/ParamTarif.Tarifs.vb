' Manages article references and their tariffs for the selected organism: saving and deleting a
' reference, carrying tariffs over to the next year for a whole category or a single reference,
' and a tariff edit panel. The tariff list (dBind_Tarif over _Tarifs) is never edited directly. A
' copy or a new object is bound to dBind_ModifTarif, and _Tarif_Mode records whether it is a
' creation or a modification. MajBoutons_Tarif enables the controls from that binding and mode.
' After each save or delete, the list binding is refreshed, the edit panel is reset and the
' current reference and category are redrawn. The VAT sector, budget account and analytic section
' combos are rebuilt whenever the edited tariff's start date changes, because their choices depend
' on that date.
Imports GallaTor.Common
Imports GallaTor.Extensions
Imports GallaTor.Objets
Imports GallaTor.Objets.Core
Imports GallaTor.UI.Core
Imports GallaTor.UI.Specialized
Imports GallaTor.Winforms
Imports GallaTor.Winforms.Krypton.Controls
Imports GallaTor.Winforms.Krypton.Forms
Imports Lordaren.Core
Imports Lordaren.Facturation.Objets
Imports Lordaren.InterServices.Objets
Imports Lordaren.Winforms.Krypton.Controls
Imports ComponentFactory.Krypton.Toolkit

Namespace Forms.Parametres
Partial Public NotInheritable Class ParamTarif
    Inherits BaseForm


#Region " Gestion des REFERENCES ARTICLES "

    ''' <summary>
    ''' Saves the reference bound to the reference edit panel. If no reference is bound or Validate
    ''' fails, the panel is cleared and nothing is saved. The reference list is reloaded only when
    ''' the save succeeds, but the panel is always reset and the category redrawn afterwards.
    ''' </summary>
    Private Sub Btn_ModifierReference_Click(sender As Object, e As EventArgs) Handles Btn_ModifierReference.Click

        Dim reference As ReferenceArticle = TryCast(dBind_ModifReference.Current, ReferenceArticle)
        If reference Is Nothing OrElse Not reference.Validate Then
            Reset_ModifReference()
            Return
        End If

        If reference.SaveToDatabase() Then LoadReferences()
        Reset_ModifReference()
        RedrawCurrentCategorie()

    End Sub

    ''' <summary>
    ''' Delete is called first and SaveToDatabase then persists it. If Delete returns False, the
    ''' panel is cleared and nothing is written. On success the lists are refreshed in the same way
    ''' as after an edit.
    ''' </summary>
    Private Sub Btn_SupprimerReference_Click(sender As Object, e As EventArgs) Handles Btn_SupprimerReference.Click

        Dim reference As ReferenceArticle = TryCast(dBind_ModifReference.Current, ReferenceArticle)
        If reference Is Nothing OrElse Not reference.Delete Then
            Reset_ModifReference()
            Return
        End If

        If reference.SaveToDatabase() Then LoadReferences()
        Reset_ModifReference()
        RedrawCurrentCategorie()

    End Sub

    ''' <summary>
    ''' Carries tariffs over to the next year for every reference in the selected category.
    ''' ReconduireTarifAnneeSuivante is called on each reference and the True results are counted.
    ''' For example, if three references are loaded and two succeed, the final message reports 2.
    ''' </summary>
    Private Sub btnReconduireCategorie_Click(sender As Object, e As EventArgs) Handles btnReconduireCategorie.Click
        Dim categorie As CategorieArticle = TryCast(dBind_Categorie.Current, CategorieArticle)
        If categorie IsNot Nothing Then
            Dim reconduitCount As Integer = 0
            Dim refColl As ReferenceArticleCollection = ReferenceArticleCollection.Load(categorie)
            ' A Nothing collection produces the same warning as a zero count. It exits before the
            ' hourglass is set, so the cursor is never left busy.
            If refColl Is Nothing Then
                UserMessage.MessageWarning("Reconduction non réalisée.", "Aucun produit actif n'est éligible à la reconduction automatique du tarif sur l'année N+1.")
                Exit Sub
            End If
            CursorSetHourglass()
            For Each reference In refColl
                If reference.ReconduireTarifAnneeSuivante Then
                    reconduitCount += 1
                End If
            Next
            ' Both references and tariffs are reloaded and both edit panels are reset, because the
            ' carryover changes data those panels may be showing.
            LoadReferences()
            dBind_Reference.ResetBindings(False)
            Reset_ModifReference()
            LoadTarifs()
            dBind_Tarif.ResetBindings(False)
            Reset_ModifTarif()
            ' The cursor is restored before either message box, so it is normal during the dialog.
            CursorSetDefaut()
            If reconduitCount = 0 Then
                UserMessage.MessageWarning("Reconduction non réalisée.", "Aucun produit actif n'est éligible à la reconduction automatique du tarif sur l'année N+1.")
                Exit Sub
            End If
            UserMessage.MessageInformation("Reconduction terminée.", "La reconduction automatique du tarif sur l'année N+1 a été réalisée pour {0} produit(s).", reconduitCount)
        End If
    End Sub

#End Region

#Region " Gestion des TARIFS D'ARTICLE "

    ''' <summary>
    ''' Builds the offer-of-service combo for the organism chosen in ctlOrg_Organisme. Entry 0 "[Non
    ''' affecté]" always comes first, so a reference without an offer still matches an item. With no
    ''' organism selected, it is the only entry.
    ''' </summary>
    Private Sub LoadCombos_Reference()
        Dim org As Organisme = ctlOrg_Organisme.Organisme
        Dim offreServciesItems As New IntegerComboItemCollection() From {
            {0, "[Non affecté]"}
        }
        If org IsNot Nothing Then
            For Each offreService In OffreServiceCollection.Load(org)
                offreServciesItems.Add(offreService.IdOffreService, offreService.Intitule)
            Next
        End If
        cmbOffreService.Initialize(offreServciesItems)
    End Sub

    ''' <summary>
    ''' The current position is saved before ResetBindings(True) and restored afterwards, so the
    ''' grid stays on the same reference row after a tariff change. The category view is then
    ''' redrawn as well.
    ''' </summary>
    Private Sub RedrawCurrentReference()

        Dim currentRow As Integer = dBind_Reference.Position
        dBind_Reference.ResetBindings(True)
        dBind_Reference.Position = currentRow

        RedrawCurrentCategorie()

    End Sub

    Private Sub ckShowHiddenReferences_CheckedChanged(sender As Object, e As EventArgs) Handles ckShowHiddenReferences.CheckedChanged

        ' Ignores the checkbox event until the form has finished loading, so setting its initial
        ' state does not trigger a reload.
        If Not _FormLoaded Then Return
        LoadReferences()

    End Sub

    Private Sub dGrid_TarifArticle_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles dGrid_TarifArticle.DataError
        ' Only display-context errors are cancelled, which hides the default error dialog when a
        ' cell value cannot be formatted. Errors raised while committing or parsing still reach
        ' the default handling.
        If e.Context = DataGridViewDataErrorContexts.Display Then e.Cancel = True
    End Sub

    ''' <summary>
    ''' Opens the selected tariff for modification. The combos are filled from one copy and a second
    ''' copy is bound to the edit panel, so the object held in _Tarifs stays untouched until a save
    ''' replaces it. With no selection, the panel is just reset.
    ''' </summary>
    Private Sub dGrid_TarifArticle_DoubleClick(sender As Object, e As EventArgs) Handles dGrid_TarifArticle.DoubleClick

        If dBind_Tarif.Current Is Nothing Then
            Reset_ModifTarif()
        Else
            Dim tarifCopy As TarifArticle = CType(dBind_Tarif.Current, TarifArticle).Copy()
            LoadCombosTarif(tarifCopy)
            dBind_ModifTarif.DataSource = CType(dBind_Tarif.Current, TarifArticle).Copy()
            _Tarif_Mode = ModeMajObjet.Modification
        End If
        MajBoutons_Tarif()

    End Sub

    ''' <summary>
    ''' Each of the three combos starts with a code-0 "[Non affecté]" entry that carries an empty
    ''' object. Real entries are added only when the tariff has an organism with accounting and a
    ''' start date other than Date.MinValue, because each list is loaded for that start date.
    ''' </summary>
    Private Sub LoadCombosTarif(tarif As TarifArticle)

        Dim secteurTvaItems As New IntegerComboItemCollection()
        Dim compteBudgetaireItems As New IntegerComboItemCollection()
        Dim compteAnalytiqueItems As New IntegerComboItemCollection()
        secteurTvaItems.Add(0, "[Non affecté]", New SecteurTva())
        compteBudgetaireItems.Add(0, "[Non affecté]", New CompteBudgetaire())
        compteAnalytiqueItems.Add(0, "[Non affecté]", New CompteAnalytique())

        If tarif IsNot Nothing AndAlso tarif.Organisme IsNot Nothing AndAlso
            tarif.Organisme.Comptabilite IsNot Nothing AndAlso tarif.DateDebutValidite <> Date.MinValue Then
            For Each secteur In SecteurTvaCollection.Load(tarif.DateDebutValidite, tarif.Comptabilite)
                secteurTvaItems.Add(secteur.IdSecteurTva, secteur.LibelleComplet, secteur)
            Next
            For Each cptbudget In CompteBudgetaireCollection.Load(tarif.DateDebutValidite, tarif.Comptabilite)
                compteBudgetaireItems.Add(cptbudget.IdCompteBudgetaire, cptbudget.LibelleComplet, cptbudget)
            Next
            For Each cptanal In CompteAnalytiqueCollection.Load(tarif.DateDebutValidite, tarif.Comptabilite)
                compteAnalytiqueItems.Add(cptanal.IdCompteAnalytique, cptanal.LibelleComplet, cptanal)
            Next
        End If

        ' With no tariff there is nothing to preselect, so only the placeholder entries are shown.
        ' Otherwise the tariff's current codes are passed as the selection.
        If tarif Is Nothing Then
            cmbSecteurTva.Initialize(secteurTvaItems)
            cmbCompteBugetaire.Initialize(compteBudgetaireItems)
            cmbSectionAnalytique.Initialize(compteAnalytiqueItems)
        Else
            cmbSecteurTva.Initialize(secteurTvaItems, tarif.CodeIdSecteurTva)
            cmbCompteBugetaire.Initialize(compteBudgetaireItems, tarif.CodeCompteBudgetaire)
            cmbSectionAnalytique.Initialize(compteAnalytiqueItems, tarif.CodeCompteAnalytique)
        End If

    End Sub

    Private Sub Reset_ModifTarif()
        ' Binding the type instead of an instance leaves Current as Nothing. MajBoutons_Tarif uses
        ' that as the signal to disable the whole edit panel.
        dBind_ModifTarif.DataSource = GetType(TarifArticle)
        _Tarif_Mode = ModeMajObjet.Aucun
        LoadCombosTarif(Nothing)
        MajBoutons_Tarif()
    End Sub

    ''' <summary>
    ''' Returns True unless the unit amount is exactly zero and the user answers No. Because of
    ''' AndAlso, nonzero amounts never show the question.
    ''' </summary>
    Private Shared Function CheckTarif(ta As TarifArticle) As Boolean

        CheckTarif = True
        If ta.MontantUnitHT = 0 AndAlso
            UserMessage.MessageQuestion(MessageQuestionType.Warning, "Montant à vérifier", "Le montant unitaire HT de ce tarif est à 0,00 €." & Environment.NewLine & Environment.NewLine & "Etes-vous sûr de vouloir valider ce tarif avec un montant égal à zéro ? ") = UserMessageResponse.No Then
            CheckTarif = False
        End If

    End Function

    ''' <summary>
    ''' Recomputes which tariff controls are enabled. The link button follows the selected row of
    ''' the tariff list, not the edited copy.
    ''' </summary>
    Private Sub MajBoutons_Tarif()

        btnLinkBellemex.Enabled = (dBind_Tarif.Current IsNot Nothing) AndAlso CType(dBind_Tarif.Current, TarifArticle).LienHttpBellemex IsNot Nothing

        If dBind_Reference.Current Is Nothing Then
            btnReconduireTarif.Enabled = False
        Else
            ' Loads the current reference's tariff as of three months before today. Carryover is
            ' allowed only when that tariff exists and EstDernierDansCategorie is True. This load
            ' runs on every call, including each panel reset.
            Dim canReconduire As Boolean = True
            Dim refer As ReferenceArticle = CType(dBind_Reference.Current, ReferenceArticle)
            Dim dateSansTrop As Date = Date.Now.AddMonths(-3)
            Dim lastTarifDMoinsTrois As TarifArticle = TarifArticle.Load(dateSansTrop, refer)
            If lastTarifDMoinsTrois Is Nothing Then
                canReconduire = False
            ElseIf lastTarifDMoinsTrois.EstDernierDansCategorie = False Then
                canReconduire = False
            End If
            btnReconduireTarif.Enabled = canReconduire
        End If

        ' With nothing bound, every field and action is disabled. The only exception is New, which
        ' is enabled when at least one reference is loaded.
        If dBind_ModifTarif.Current Is Nothing Then

            Txt_Libelle.TextEnabled = False
            Txt_MontantUnitHT.TextEnabled = False
            DtPick_DtDebValidite.DateEnabled = False
            DtPick_DtDebValidite.Checked = False
            DtPick_DtFinValidite.DateEnabled = False
            DtPick_DtFinValidite.Checked = False
            ckEstRemisable.Enabled = False
            Btn_EffacerTarif.Enabled = False
            Btn_AjouterTarif.Enabled = False
            Btn_ModifierTarif.Enabled = False
            Btn_SupprimerTarif.Enabled = False

            Btn_NewTarif.Enabled = (_References IsNot Nothing AndAlso _References.Count > 0)
            cmbSecteurTva.ListeEnabled = False
            cmbCompteBugetaire.ListeEnabled = False
            cmbSectionAnalytique.ListeEnabled = False
            cmbRythmeFacturation.ListeEnabled = False
            lblIdTarif.Text = "ID: N/A"

        Else

            ' A tariff flagged EstUtilise keeps its amount, discount flag and delete button
            ' locked, while its label, dates and accounts stay editable. Add and Modify are
            ' mutually exclusive through _Tarif_Mode.
            Dim tarif As TarifArticle = DirectCast(dBind_ModifTarif.Current, TarifArticle)
            Dim isUsed As Boolean = tarif.EstUtilise
            Txt_Libelle.TextEnabled = True
            Txt_MontantUnitHT.TextEnabled = Not isUsed
            DtPick_DtDebValidite.DateEnabled = True
            DtPick_DtFinValidite.DateEnabled = True
            ckEstRemisable.Enabled = Not isUsed
            Btn_EffacerTarif.Enabled = True
            Btn_AjouterTarif.Enabled = _Tarif_Mode = ModeMajObjet.Creation
            Btn_ModifierTarif.Enabled = _Tarif_Mode = ModeMajObjet.Modification
            Btn_SupprimerTarif.Enabled = (_Tarif_Mode = ModeMajObjet.Modification) And Not isUsed

            Btn_NewTarif.Enabled = False
            cmbSecteurTva.ListeEnabled = True
            cmbCompteBugetaire.ListeEnabled = True
            cmbSectionAnalytique.ListeEnabled = True
            cmbRythmeFacturation.ListeEnabled = True
            lblIdTarif.Text = "ID: {0}".ToFormatInvariant(tarif.IdTarifArticle)

        End If

    End Sub

    Private Sub btnLinkBellemex_Click(sender As Object, e As EventArgs) Handles btnLinkBellemex.Click
        Dim tarif As TarifArticle = CType(dBind_Tarif.Current, TarifArticle)
        If tarif IsNot Nothing Then
            ' The Using block disposes whatever object OpenUrl returns as soon as the call
            ' completes.
            Using Navigateur.OpenUrl(tarif.LienHttpBellemex)
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Prepares a new tariff for the current organism, category and reference, and does nothing if
    ''' any of the three is missing. Its defaults come from the last tariff in _Tarifs if there is
    ''' one. Otherwise they come from _LastModifiedTarif, and failing that from fixed values.
    ''' </summary>
    Private Sub Btn_NewTarif_Click(sender As Object, e As EventArgs) Handles Btn_NewTarif.Click

        If ctlOrg_Organisme.Organisme Is Nothing OrElse dBind_Categorie.Current Is Nothing OrElse dBind_Reference.Current Is Nothing Then
            Return
        End If

        Dim oldTarif As TarifArticle = Nothing
        If _Tarifs IsNot Nothing AndAlso _Tarifs.Count > 0 Then oldTarif = _Tarifs.Item(_Tarifs.Count - 1)

        Dim newTarif As New TarifArticle() With {
            .CodeOrganisme = ctlOrg_Organisme.Organisme.IdOrganisme,
            .CodeCategorie = DirectCast(dBind_Categorie.Current, CategorieArticle).IdCategorie,
            .CodeReference = DirectCast(dBind_Reference.Current, ReferenceArticle).IdReference
        }

        ' With no earlier tariff for this reference, the label comes from the reference. The
        ' remaining fields are copied from the last tariff saved in this form, or default to code
        ' 0 and billing rhythm "P".
        If oldTarif Is Nothing Then
            newTarif.Libelle = DirectCast(dBind_Reference.Current, ReferenceArticle).LibelleReference
            If _LastModifiedTarif Is Nothing Then
                newTarif.CodeCompteBudgetaire = 0
                newTarif.CodeCompteAnalytique = 0
                newTarif.RythmeFacturation = "P"
            Else
                newTarif.DateDebutValidite = _LastModifiedTarif.DateDebutValidite
                newTarif.DateFinValidite = _LastModifiedTarif.DateFinValidite
                newTarif.CodeCompteBudgetaire = _LastModifiedTarif.CodeCompteBudgetaire
                newTarif.CodeCompteAnalytique = _LastModifiedTarif.CodeCompteAnalytique
                newTarif.CodeIdSecteurTva = _LastModifiedTarif.CodeIdSecteurTva
                newTarif.Remisable = _LastModifiedTarif.Remisable
                newTarif.RythmeFacturation = _LastModifiedTarif.RythmeFacturation
            End If
        Else
            newTarif.Libelle = oldTarif.Libelle
            ' The new validity period follows on from the previous tariff. If the previous tariff
            ' ends on day D, the new one starts on day D+1. An open-ended previous tariff makes
            ' the new one start today.
            If oldTarif.DateFinValidite = Nothing Then
                newTarif.DateDebutValidite = Now.Date
            Else
                newTarif.DateDebutValidite = oldTarif.DateFinValidite.AddDays(1)
            End If
            newTarif.CodeCompteBudgetaire = oldTarif.CodeCompteBudgetaire
            newTarif.CodeCompteAnalytique = oldTarif.CodeCompteAnalytique
            newTarif.CodeIdSecteurTva = oldTarif.CodeIdSecteurTva
            newTarif.Remisable = oldTarif.Remisable
            newTarif.RythmeFacturation = oldTarif.RythmeFacturation
        End If

        LoadCombosTarif(newTarif)
        ' Each copied VAT sector, budget account and analytic section is checked against the new
        ' start date. If it no longer exists, starts after that date, or has an end date before
        ' it, its code falls back to 0. An end date of Nothing means the entity is open-ended, so
        ' only its start is checked.
        Dim startDate As Date = newTarif.DateDebutValidite
        Dim secteurDet As SecteurTva = SecteurTva.GetSecteurTva(newTarif.CodeIdSecteurTva)
        If secteurDet Is Nothing Then
            newTarif.CodeIdSecteurTva = 0
        ElseIf secteurDet.DateDebutValidite > startDate Or (secteurDet.DateFinValidite <> Nothing And secteurDet.DateFinValidite < startDate) Then
            newTarif.CodeIdSecteurTva = 0
        End If
        Dim compteUsed As CompteBudgetaire = newTarif.CompteBudgetaire
        If compteUsed Is Nothing Then
            newTarif.CodeCompteBudgetaire = 0
        ElseIf compteUsed.DateDebutValidite > startDate Or (compteUsed.DateFinValidite <> Nothing And compteUsed.DateFinValidite < startDate) Then
            newTarif.CodeCompteBudgetaire = 0
        End If
        Dim sectionUsed As CompteAnalytique = newTarif.CompteAnalytique
        If sectionUsed Is Nothing Then
            newTarif.CodeCompteAnalytique = 0
        ElseIf sectionUsed.DateDebutValidite > startDate Or (sectionUsed.DateFinValidite <> Nothing And sectionUsed.DateFinValidite < startDate) Then
            newTarif.CodeCompteAnalytique = 0
        End If
        dBind_ModifTarif.DataSource = newTarif
        _Tarif_Mode = ModeMajObjet.Creation
        MajBoutons_Tarif()

    End Sub

    Private Sub Btn_EffacerTarif_Click(sender As Object, e As EventArgs) Handles Btn_EffacerTarif.Click
        Reset_ModifTarif()
    End Sub

    Private Sub Btn_AjouterTarif_Click(sender As Object, e As EventArgs) Handles Btn_AjouterTarif.Click

        Dim tarif As TarifArticle = TryCast(dBind_ModifTarif.Current, TarifArticle)
        If tarif Is Nothing Then
            Reset_ModifTarif()
            Return
        End If

        ' The three combo selections are copied onto the tariff explicitly before checking, since
        ' they are read here rather than through the binding.
        tarif.CodeIdSecteurTva = CInt(cmbSecteurTva.SelectedValue)
        tarif.CodeCompteBudgetaire = CInt(cmbCompteBugetaire.SelectedValue)
        tarif.CodeCompteAnalytique = CInt(cmbSectionAnalytique.SelectedValue)

        ' When the zero-amount question is declined or validation fails, the method returns
        ' without resetting, so the user can correct the panel.
        If Not CheckTarif(tarif) Then Return
        If Not tarif.Validate Then Return

        ' Reload refreshes the saved tariff before it is appended to the list. _LastModifiedTarif
        ' is updated even if the save fails, and it seeds the next new tariff when a reference has
        ' no tariffs.
        If tarif.SaveToDatabase() Then
            tarif.Reload()
            _Tarifs.Add(tarif)
        End If
        _LastModifiedTarif = tarif.Copy()
        dBind_Tarif.ResetBindings(False)
        Reset_ModifTarif()
        dBind_Tarif.ResetBindings(False)
        RedrawCurrentReference()

    End Sub

    ''' <summary>
    ''' Handles modification the same way as creation, except the saved tariff replaces the list
    ''' entry whose ObjectId matches. If no entry matches (-1), the list is left as it is. On a
    ''' failed check, the panel stays open for correction.
    ''' </summary>
    Private Sub Btn_ModifierTarif_Click(sender As Object, e As EventArgs) Handles Btn_ModifierTarif.Click

        Dim tarif As TarifArticle = TryCast(dBind_ModifTarif.Current, TarifArticle)
        If tarif Is Nothing Then
            Reset_ModifTarif()
            Return
        End If

        tarif.CodeIdSecteurTva = CInt(cmbSecteurTva.SelectedValue)
        tarif.CodeCompteBudgetaire = CInt(cmbCompteBugetaire.SelectedValue)
        tarif.CodeCompteAnalytique = CInt(cmbSectionAnalytique.SelectedValue)

        If CheckTarif(tarif) AndAlso tarif.Validate Then
            If tarif.SaveToDatabase() Then
                tarif.Reload()
                Dim index As Integer = _Tarifs.FindObjectIndexByGuid(tarif.ObjectId)
                If index <> -1 Then
                    _Tarifs.Item(index) = tarif
                End If
            End If
            _LastModifiedTarif = tarif.Copy()
            dBind_Tarif.ResetBindings(False)
            Reset_ModifTarif()
            dBind_Tarif.ResetBindings(False)
            RedrawCurrentReference()
        End If

    End Sub

    Private Sub Btn_SupprimerTarif_Click(sender As Object, e As EventArgs) Handles Btn_SupprimerTarif.Click

        ' If Delete refuses, the panel is cleared and nothing is written.
        Dim tarif As TarifArticle = TryCast(dBind_ModifTarif.Current, TarifArticle)
        If tarif Is Nothing OrElse Not tarif.Delete() Then
            Reset_ModifTarif()
            Return
        End If

        ' The list index is found before saving, and the entry is removed only when the save
        ' succeeds.
        Dim index As Integer = _Tarifs.FindObjectIndexByGuid(tarif.ObjectId)
        If tarif.SaveToDatabase() Then
            If index <> -1 Then _Tarifs.RemoveAt(index)
        End If
        dBind_Tarif.ResetBindings(False)
        Reset_ModifTarif()
        dBind_Tarif.ResetBindings(False)
        RedrawCurrentReference()

    End Sub

    ''' <summary>
    ''' Carries over only the selected reference. On failure the cursor is restored before the error
    ''' dialog. On success the tariffs are reloaded and the edit panel is cleared.
    ''' </summary>
    Private Sub btnReconduireTarif_Click(sender As Object, e As EventArgs) Handles btnReconduireTarif.Click
        Dim reference As ReferenceArticle = TryCast(dBind_Reference.Current, ReferenceArticle)
        If reference IsNot Nothing Then
            CursorSetHourglass()
            If Not reference.ReconduireTarifAnneeSuivante Then
                CursorSetDefaut()
                UserMessage.MessageCritical("Erreur", "Une erreur s'est produite dans le processus de reconduction automatique de la tarification de ce produit.")
                Exit Sub
            End If
            LoadTarifs()
            dBind_Tarif.ResetBindings(False)
            Reset_ModifTarif()
            CursorSetDefaut()
            UserMessage.MessageInformation("Reconduction terminée.", "La reconduction en année N+1 du produit <{0}> est réalisée avec succès.", reference.LibelleReference)
        End If
    End Sub

    ''' <summary>
    ''' The start date decides which VAT sectors and accounts are valid, so every date change is
    ''' written to the bound tariff and the combos are rebuilt. With nothing bound, only the
    ''' placeholders remain.
    ''' </summary>
    Private Sub DtPick_DtDebValidite_ValueChanged(sender As Object, e As EventArgs) Handles DtPick_DtDebValidite.ValueChanged
        Dim tarif As TarifArticle = TryCast(dBind_ModifTarif.Current, TarifArticle)
        If tarif IsNot Nothing Then tarif.DateDebutValidite = DtPick_DtDebValidite.Value
        LoadCombosTarif(tarif)
    End Sub

    Private Sub Txt_MontantUnitHT_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Txt_MontantUnitHT.KeyPress
        ' Bloque la saisie du point "." et convertit en virgule ","
        If e.KeyChar = "."c Then e.KeyChar = ","c
    End Sub

#End Region


End Class
End Namespace
