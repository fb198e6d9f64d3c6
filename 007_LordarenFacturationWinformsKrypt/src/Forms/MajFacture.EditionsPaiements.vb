' Handles the print actions and the edition, payment and reduction panels of the invoice form.
' Each print handler follows the same sequence: load a mail-merge model, connect the form's events
' to it, add the invoice or edition, print, disconnect, release the model, invalidate the
' invoice's related editions and rebind the editions grid. MajBoutons_Editions then recomputes the
' button states from the invoice and the selected edition row. Payment rows are coloured in the
' grid, and edits made in ucMajPaiement are pushed back into the invoice's payment collection.
Option Explicit On

Imports System.Windows.Forms
Imports System.ComponentModel
Imports ComponentFactory.Krypton.Toolkit
Imports Lordaren.Facturation.Winforms.Krypton.Controls

Imports GallaTor.Extensions
Imports GallaTor.UI.Core
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports GallaTor.Objets.Editions

Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.UIWorkers
Imports Lordaren.Facturation.Editions


Namespace Forms
Partial Public NotInheritable Class MajFacture
   Inherits Global.GallaTor.Winforms.Krypton.Forms.BaseForm
   Implements CompteTiers.IMajFactureForm

#Region "Enum"
   Private Enum ListItemType
      SuiviFacture
      Destinataire
      DetailArticle
      Editions
      SuiviPaiement
      Diminution
   End Enum

   Private Structure ItemInfo
      Public Type As ListItemType
      Public Description As String
   End Structure
#End Region

#Region "Déclarations des variables Membres"
   ' Données

   ' Controles

#End Region

#Region "Edition Relance - Facture"
   Private Sub Btn_PrintRelance_Click(sender As Object, e As EventArgs) Handles Btn_PrintRelance.Click
      ' The reminder is built from the selected edition row, and nothing happens when no row is
      ' selected.
      Dim _editHistoView As EditHistoViewFact = CType(dBindEditions.Current, EditHistoViewFact)
      If _editHistoView Is Nothing Then Return

      ' Seulement si relance autorisée
      If Not _editHistoView.Modele.CanEditRelance Then Return

      'Chargement du publipostage
      _Publipostage = DirectCast(_editHistoView.Modele.ClassType.CreateInstance(_editHistoView.Annee), IBasePublipostage)
      ' The model is created for the year of the selected edition, not the current year. A model
      ' whose creation yields Nothing ends up here as Nothing.
      If _Publipostage IsNot Nothing Then
         ' The instance must also implement IEditionRelance, because DirectCast throws if it does
         ' not.
         ConnectBaseFormEvents(_Publipostage)

         ' Ajout de l'article de relance dans le publipostage
         DirectCast(_Publipostage, IEditionRelance).AjouterElementRelance(_editHistoView.EditHisto)

         'Impression du pdf
         _Publipostage.PrintRelance()

         ' Events are disconnected only after printing, so the form receives the model's events
         ' for the whole print. In both branches the _Publipostage field is cleared afterwards, so
         ' it holds a model only during this handler.
         DisconnectBaseFormEvents(_Publipostage)
      Else
         UserMessage.MessageCritical("Erreur de chargement d'un publipostage", "Le publipostage que vous voulez relancer n'a pu être chargé.")
      End If

      ' Supprimer le publipostage
      _Publipostage = Nothing

      ' Invalidation
      _Facture.InvalidateRelatedEditions()

      ' Reset Affichage
      dBindEditions.ResetBindings(False)
      ' Called after the rebind so the button states reflect the refreshed edition list.
      MajBoutons_Editions()
   End Sub
#End Region

#Region "Edition Lettre Anomalie Chèques"
   Private Sub Btn_PrintAnomalieCheque_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_PrintAnomalieCheque.Click

      ' When a letter already exists, the user confirms with the date of its latest edition.
      ' Answering No exits before any model is loaded.
      If _Facture.EditionLettreAnomalie IsNot Nothing Then
         If (UserMessage.MessageQuestion(MessageQuestionType.YesNo, "ATTENTION", "Une lettre d'anomalie chèque a déjà été éditée le {0}. Etes-vous sûr de vouloir éditer une nouvelle lettre d'anomalie chèque ?", _
                             _Facture.EditionLettreAnomalie.DernierSuivi.DateHeureEdition.ToShortDateString()) = UserMessageResponse.No) Then Exit Sub
      End If

      ' Only NullReferenceException is caught. The Finally block still runs on the early Return
      ' when no model exists. That Return skips the invalidation and rebind below, since nothing
      ' was printed.
      Try
         ' Chargement du modèle
         _UIWorker.LoadPublipostageLettreAnomalie(_Facture, Annee.CurrentAnnee)
         If _UIWorker.Publipostage Is Nothing Then
            UserMessage.MessageWarning("Document non défini !", "Aucun modèle de document de lettre d'anomalie chèque n'est disponible pour l'organisme sélectionné.")
            Return
         End If

         ConnectBaseFormEvents(_UIWorker.Publipostage)

         ' Ajout de l'article
         _UIWorker.AjouterElement(_Facture)

         ' Impression du pdf
         _UIWorker.Print()

         DisconnectBaseFormEvents(_UIWorker.Publipostage)

      Catch ex As NullReferenceException
         UserMessage.MessageCritical("Erreur de chargement d'un publipostage", "Le publipostage que vous voulez réaliser n'a pu être chargé.")
      Finally
         ' Supprimer le publipostage
         _UIWorker.ResetPublipostage()
      End Try

      ' Invalidation
      _Facture.InvalidateRelatedEditions()

      ' Reset Affichage
      dBindEditions.ResetBindings(False)
      MajBoutons_Editions()
   End Sub

#End Region

#Region "Edition Copie détail d'un titre"
   ''' <summary>
   ''' Unlike the anomaly letter, a second copy is never printed, and MajBoutons_Editions also
   ''' disables the button once a copy exists.
   ''' </summary>
   Private Sub btnImprDetailTitre_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnImprDetailTitre.Click
      ' Permet de pas imprimer plusieurs fois la même édition
      If _Facture.EditionCopieTitre IsNot Nothing Then Exit Sub

      Try
         ' Chargement du modèle
         _UIWorker.LoadPublipostageDetailTitre(_Facture, Annee.CurrentAnnee)
         ' Here too, the Finally block releases the worker's model even when this Return is taken.
         If _UIWorker.Publipostage Is Nothing Then
            UserMessage.MessageWarning("Document non défini !", "Aucun modèle de document <copie détail titre> n'est disponible pour l'organisme sélectionné.")
            Return
         End If

         ConnectBaseFormEvents(_UIWorker.Publipostage)

         ' Ajout de l'article
         _UIWorker.AjouterElement(_Facture)

         ' Impression du pdf
         _UIWorker.Print()

         DisconnectBaseFormEvents(_UIWorker.Publipostage)

      Catch ex As NullReferenceException
         UserMessage.MessageCritical("Erreur de chargement d'un publipostage", "Le publipostage que vous voulez réaliser n'a pu être chargé.")
      Finally
         ' Supprimer le publipostage
         _UIWorker.ResetPublipostage()
      End Try

      ' Invalidation
      _Facture.InvalidateRelatedEditions()

      ' Reset Affichage
      dBindEditions.ResetBindings(False)
      MajBoutons_Editions()
   End Sub
#End Region

#Region "Gestion de l'affichage suivi éditions"

   Private Sub dBindEditions_ListChanged(ByVal sender As Object, ByVal e As ListChangedEventArgs) Handles dBindEditions.ListChanged
      ' Runs on every list change, so the title count always matches the bound editions.
      Lbl_TitGridEditions.Text = "Liste des éditions rattachées à cette facture (Nb: {0})".ToFormatInvariant(dBindEditions.Count)
   End Sub

   Private Sub dBindEditions_CurrentChanged(ByVal sender As Object, ByVal e As EventArgs) Handles dBindEditions.CurrentChanged
      MajBoutons_Editions()
   End Sub

   Private Sub MajAffiche_Editions()
      If _Facture Is Nothing Then Exit Sub
   End Sub

   Private Sub MajBoutons_Editions()
      ' Enabled for every organisation except the one whose identifier is compared here.
      Btn_PrintAnomalieCheque.Enabled = Not _Facture.Organisme.IdOrganisme = "GDS67"

      ' VB And evaluates both operands; the button needs a title and no copy already printed.
      btnImprDetailTitre.Enabled = _Facture.HasTitre And (Not _Facture.HasEditionCopieTitre)

      Dim _editHistoView As EditHistoViewFact = CType(dBindEditions.Current, EditHistoViewFact)
      ' With no selected edition, only the row-dependent buttons are turned off. The two buttons
      ' set above do not depend on the selection.
      If _editHistoView Is Nothing Then
         ' Groupe Suppression, Reédition
         Btn_Supprimer.Enabled = False
         Btn_Reedition.Enabled = False

         ' Groupe Relance
         Btn_PrintRelance.Enabled = False

         Return
      End If

      ' Groupe Relance
      Btn_PrintRelance.Enabled = dBindEditions.Count > 0 _
                                 And _editHistoView.IsAllowedAjout _
                                 And _Facture.RestePayer > 0 _
                                 And _editHistoView.Modele.CanEditRelance

      ' Groupe Suppression, Reédition
      Btn_Supprimer.Enabled = _editHistoView.EstDernierRang And _editHistoView.IsAllowedSuppression
      Btn_Reedition.Enabled = _editHistoView.Modele.HasReedition
   End Sub

#End Region

#Region "Gestion de l'affichage du suivi des paiements"
   Private Sub MajAffiche_Paiements()
      If _Facture Is Nothing Then Exit Sub

      ' For an invoice, the payments grid is docked at the top and leaves room for the payment
      ' editor plus a 6-pixel gap. For example, a 400-pixel panel with a 150-pixel editor gives
      ' 400 - 150 - 6 = 244. Otherwise the grid fills the panel and the editor is hidden.
      If _Facture.EstFacture Then
         SubPan_Paiements.Dock = DockStyle.Top
         SubPan_Paiements.Height = Pan_SuiviPaiement.Height - ucMajPaiement.Height - 6

         ucMajPaiement.Visible = True
      Else
         SubPan_Paiements.Dock = DockStyle.Fill

         ucMajPaiement.Visible = False
      End If
   End Sub

   Private Sub dGrid_Paiements_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles dGrid_Paiements.DataError
      ' Empêche cette erreur de remonter à l'utilisateur
      e.Cancel = True
   End Sub

   Private Sub dGrid_Paiements_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles dGrid_Paiements.DoubleClick
      ' Only when TypeFacture is "F" does a double-click load the selected payment into the
      ' editor.
      If _Facture.TypeFacture = "F" Then
         Dim _Paiement As Paiement = CType(dBindPaiements.Current, Paiement)

         If _Paiement IsNot Nothing Then
            ucMajPaiement.LoadPaiement(_Paiement)
         End If
      End If
   End Sub

   Private Sub dGrid_Paiements_CellFormatting(ByVal sender As Object, ByVal e As DataGridViewCellFormattingEventArgs) Handles dGrid_Paiements.CellFormatting
      ' Header cells have index -1 and no bound payment, so they are skipped.
      If e.ColumnIndex < 0 Or e.RowIndex < 0 Then Exit Sub

      Dim _rowPaiement As Paiement = CType(dGrid_Paiements.Rows(e.RowIndex).DataBoundItem, Paiement)

      ' Mise en couleur des incidents de paiement.
      If _rowPaiement.HasIncidentPaiement Then
         ' The selection colour is the row colour lowered by 50 on each channel: 255→205, 192→142,
         ' 203→153.
         e.CellStyle.BackColor = Color.FromArgb(255, 192, 203)
         e.CellStyle.SelectionBackColor = Color.FromArgb(205, 142, 153)
      End If

      ' Mise en couleur des colonnes de validation.
      If Not _rowPaiement.HasValidation Then
         Select Case dGrid_Paiements.Columns(e.ColumnIndex).Name
            Case "Col_DtValidation", "Col_LibTypeValidation", "Col_LibBordereau"
               e.CellStyle.BackColor = Color.FromArgb(192, 192, 192)
               e.CellStyle.SelectionBackColor = Color.FromArgb(192, 192, 192)
         End Select
      End If
   End Sub

   Private Sub dBindPaiements_ListChanged(ByVal sender As Object, ByVal e As ListChangedEventArgs) Handles dBindPaiements.ListChanged
      Lbl_TitGridPaiements.Text = "Liste des paiements effectués (Nb : {0})".ToFormatInvariant(dBindPaiements.Count)
   End Sub

   Private Sub ucMajPaiement_PaiementUpdated(ByVal sender As Object, ByVal e As PaiementUpdatedEventArgs) Handles ucMajPaiement.PaiementUpdated
      Try
         ' With action Aucune the collection is left unchanged, but the invoice binding is still
         ' reset so the paid and remaining totals are redisplayed.
         If e.Action <> ActionRealiseSurObjet.Aucune Then
            _Facture.Paiements.UpdateElement(e.CurrentPaiement, e.Action)
         End If

         ' Mise à jour montants payés facture.
         dBindFacture.ResetCurrentItem()

      Catch ex As ArgumentNullException
         ' Errors from the collection update are reported to the user instead of propagating out
         ' of the editor's event.
         UserMessage.MessageException(ex)
      Catch ex As UpdateEntityCollectionException(Of Paiement)
         UserMessage.MessageException(ex)
      End Try
   End Sub
#End Region

#Region "Gestion de l'affichage du suivi des diminutions"
   Private Sub dBindDiminutions_ListChanged(ByVal sender As Object, ByVal e As ListChangedEventArgs) Handles dBindDiminutions.ListChanged
      ' Keeps the reductions title count in step with the bound list on each change.
      Lbl_TitGridDiminutions.Text = "Liste des diminutions de recette rattachées à cette facture (Nb: {0})".ToFormatInvariant(dBindDiminutions.Count)
   End Sub

   Private Sub MajAffiche_Diminutions()
      If _Facture Is Nothing Then Exit Sub

      'Pas encore pris en charge.
   End Sub
#End Region

End Class
End Namespace
