' Shows the orders of one lot in a grid, sorted by third-party identifier, and prints the checked
' ones in batches as manufacturer purchase orders or as receipts. The grid is bound to the shared
' _Commandes collection through dBindCommandes, and each row's checkbox sets that order's Selected
' flag. After every selection change the handlers call CompteElements, which reaches
' OnCompteElements to refresh the status text, the multi-selection counter and whether the two
' edit buttons are enabled. A double-click opens MajCommande on a copy of the order, and the
' CommandeUpdated callback writes the edited order back into the collection.
Imports GallaTor.Extensions
Imports GallaTor.UI.Core
Imports GallaTor.Winforms.Krypton
Imports Lordaren.Facturation.Objets

Namespace Forms.Commandes
Public NotInheritable Class DetailCommandes
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

#Region " Members "
    ''' <summary>
    ''' Built once in the constructor from the lot's orders. Every handler reads it, and each item's
    ''' Selected flag holds the user's checkbox choice.
    ''' </summary>
    Private ReadOnly _Commandes As CommandeCollection
    ''' <summary>
    ''' Not used here directly. It is only handed to each MajCommande dialog opened by a
    ''' double-click.
    ''' </summary>
    Private ReadOnly _FactureUIWorker As UIWorkers.IEditionFactureUIWorker
#End Region

#Region " Constructeurs "
    ''' <summary>
    ''' InitializeComponent must run before anything else because the banner texts and
    ''' dBindCommandes are created by the designer. The argument checks therefore run after the form
    ''' is built.
    ''' </summary>
    Public Sub New(lot As Objets.LotCde, factureUIWorker As UIWorkers.IEditionFactureUIWorker)

        ' Cet appel est requis par le concepteur.
        Me.InitializeComponent()

        If lot Is Nothing Then Throw New ArgumentNullException("lot")
        If factureUIWorker Is Nothing Then Throw New ArgumentNullException("factureUIWorker")
        Me._FactureUIWorker = factureUIWorker

        ' The designer's banner text is used as a format pattern, and the lot's full number phrase
        ' is inserted into it.
        Me.BanniereTitre = Me.BanniereTitre.ToFormatInvariant("au lot de commandes n°" & lot.LibelleNumeroLotComplet)
        Me.BanniereTexte = Me.BanniereTexte.ToFormatInvariant("au lot de commandes n°" & lot.LibelleNumeroLotComplet)

        ' Sorting by IdentifiantTiers sets the row order shown in the grid.
        Dim ListeAlimentee = From com In lot.Commandes
                             Select com
                             Order By com.IdentifiantTiers
        Me._Commandes = CommandeCollection.NewInstance(ListeAlimentee)
        Me.dBindCommandes.DataSource = Me._Commandes
    End Sub

    ''' <summary>
    ''' Clears any selection left on the orders, loads their related elements, then rebinds the
    ''' source so the grid shows the loaded data before the counters are computed.
    ''' </summary>
    Private Sub For_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me._Commandes.SelectNone()
        Me._Commandes.ForceLoadItemsRelatedElements()
        Me.dBindCommandes.DataSource = Me._Commandes
        Me.CompteElements()
    End Sub
#End Region

#Region " Bouton Fermer "
    Private Sub Btn_Fermer_Click(sender As Object, e As EventArgs) Handles Btn_Fermer.Click
        Me.Close()
    End Sub
#End Region

#Region " Bouton Editer les commandes Fabricants "
    ''' <summary>
    ''' Consecutive eligible orders that share a template UniqueId go into one mail merge. When the
    ''' UniqueId changes, the pending merge is printed, unhooked and reset before the next template
    ''' is loaded. For example, selected orders with templates A, A, B, A give three print runs: A
    ''' with two orders, then B, then A again, because only the previous template is compared.
    ''' </summary>
    Private Sub Btn_EditComFabr_Click(sender As Object, e As EventArgs) Handles Btn_EditComFabr.Click
        If Me._Commandes IsNot Nothing Then
            'Message d'information pour prévenir l'utilisateur...
            UserMessage.MessageInformation("ATTENTION", "Seuls les bons de commande fabricant non encore imprimées seront édités.")

            Dim publipostageUniqueId As ModeleCommande.PublipostageBonCommande = Nothing
            Dim publipostageLoad As ModeleCommande.PublipostageBonCommande

            For Each com As Objets.Commande In Me._Commandes.SelectedItems
                publipostageLoad = TryCast(com.ModeleBonCommande, ModeleCommande.PublipostageBonCommande)

                'Le reçu ne peut être édité qu'une seule fois...
                If com.CanEditBonCommandeFabricant And publipostageLoad IsNot Nothing Then
                    'Si ce n'est pas le même modèle que pour le publipostage précédant, on l'imprime
                    If publipostageUniqueId Is Nothing OrElse publipostageUniqueId.UniqueId <> publipostageLoad.UniqueId Then
                        'Si un publipostage est en attente, on l'imprime
                        If publipostageUniqueId IsNot Nothing Then
                            publipostageUniqueId.Print()
                            Me.DisconnectBaseFormEvents(publipostageUniqueId.Publipostage)
                            publipostageUniqueId.ResetPublipostage()
                        End If

                        'Création du template pour un bon de commande
                        publipostageUniqueId = publipostageLoad
                        ' If loading leaves no mail merge, the handler stops here. The remaining
                        ' selected orders are not processed and the form stays open.
                        publipostageUniqueId.LoadPublipostageBonFabricant(com)
                        If publipostageUniqueId.Publipostage Is Nothing Then
                            Exit Sub
                        Else
                            ' The mail merge's events are connected to the form only while it is
                            ' pending. Every print below is followed by a disconnect.
                            Me.ConnectBaseFormEvents(publipostageUniqueId.Publipostage)
                        End If
                    End If
                    'Ajout de l'élément courant
                    publipostageUniqueId.AjouterElement(com)
                Else
                    ' Unchecking skipped orders means the selection left afterwards matches only
                    ' what was actually sent to print.
                    com.Selected = False
                End If
            Next

            'Si il y a un publipostage en attente, on l'imprime
            If publipostageUniqueId IsNot Nothing AndAlso publipostageUniqueId.Publipostage IsNot Nothing Then
                publipostageUniqueId.Print()
                Me.DisconnectBaseFormEvents(publipostageUniqueId.Publipostage)
                publipostageUniqueId.ResetPublipostage()
            End If
            ' The form closes after printing even when no order was eligible.
            Me.Close()
        End If
    End Sub
#End Region

#Region " Bouton Editer tous les reçus "
    ''' <summary>
    ''' Works the same way as the manufacturer edit, but the mail merge items are the orders'
    ''' invoices. Orders with no Facture are skipped without being unchecked, so they stay selected.
    ''' </summary>
    Private Sub Btn_EditAllRecu_Click(sender As Object, e As EventArgs) Handles Btn_EditAllRecu.Click
        If Me._Commandes IsNot Nothing Then
            'Message d'information pour prévenir l'utilisateur...
            UserMessage.MessageInformation("ATTENTION", "Seuls les reçus des commandes payées et non encore imprimées seront édités.")

            Dim publipostageUniqueId As ModeleCommande.PublipostageBonCommande = Nothing
            Dim publipostageLoad As ModeleCommande.PublipostageBonCommande

            For Each com As Objets.Commande In Me._Commandes.SelectedItems
                publipostageLoad = TryCast(com.ModeleBonCommande, ModeleCommande.PublipostageBonCommande)
                If com.Facture IsNot Nothing Then
                    'Le reçu ne peut être édité qu'une seule fois...
                    If com.CanEditRecu And publipostageLoad IsNot Nothing Then
                        'Si ce n'est pas le même modèle que pour le publipostage précédant, on l'imprime
                        If publipostageUniqueId Is Nothing OrElse publipostageUniqueId.UniqueId <> publipostageLoad.UniqueId Then
                            'Si un publipostage est en attente, on l'imprime
                            If publipostageUniqueId IsNot Nothing Then
                                publipostageUniqueId.Print()
                                Me.DisconnectBaseFormEvents(publipostageUniqueId.Publipostage)
                                publipostageUniqueId.ResetPublipostage()
                            End If

                            'Création du template pour un reçu
                            publipostageUniqueId = publipostageLoad
                            ' The receipt template is loaded from the first invoice of the group,
                            ' not from the order.
                            publipostageUniqueId.LoadPublipostageRecu(com.Facture)
                            If publipostageUniqueId.Publipostage Is Nothing Then
                                Exit Sub
                            Else
                                Me.ConnectBaseFormEvents(publipostageUniqueId.Publipostage)
                            End If
                        End If
                        'Ajout de l'élément courant
                        publipostageUniqueId.AjouterElement(com.Facture)
                    Else
                        com.Selected = False
                    End If
                End If
            Next

            'Si il y a un publipostage en attente, on l'imprime
            If publipostageUniqueId IsNot Nothing AndAlso publipostageUniqueId.Publipostage IsNot Nothing Then
                publipostageUniqueId.Print()
                Me.DisconnectBaseFormEvents(publipostageUniqueId.Publipostage)
                publipostageUniqueId.ResetPublipostage()
            End If
            Me.Close()
        End If
    End Sub
#End Region

#Region "Gestion du compteur affichés"
    ''' <summary>
    ''' Called through CompteElements after each selection change. With a null or empty collection
    ''' it shows 0 and 0 and disables both buttons.
    ''' </summary>
    Protected Overrides Sub OnCompteElements(e As EventArgs)
        MyBase.OnCompteElements(e)

        If Me._Commandes Is Nothing OrElse Me._Commandes.Count = 0 Then
            Me.StatusSetInfo(GallaTor.UI.Core.FormIcons.Information, "Nb commandes : {0} - Nb commandes sélectionnées : {1}", 0, 0)
        Else
            Me.StatusSetInfo(GallaTor.UI.Core.FormIcons.Information, "Nb commandes : {0} - Nb commandes sélectionnées : {1}", Me._Commandes.Count, Me._Commandes.NombreTotalSelectionne)
        End If

        ' The counter takes the count from the binding source, not from the collection.
        Me.MultiSel_Liste.LinkedElementsCount = Me.dBindCommandes.Count
        If Me._Commandes Is Nothing OrElse Me._Commandes.Count = 0 Then
            Me.Btn_EditAllRecu.Enabled = False
            Me.Btn_EditComFabr.Enabled = False
        Else
            ' Button availability comes from collection-level flags computed over the selected
            ' items.
            Me.Btn_EditAllRecu.Enabled = Me._Commandes.SelectedItemsCanEditRecu
            Me.Btn_EditComFabr.Enabled = Me._Commandes.SelectedItemsCanEditBonCommandeFabricant
        End If
    End Sub
#End Region

#Region " DblClick sur un Commande "
    Private Sub dGrid_Commandes_DoubleClick(sender As Object, e As EventArgs) Handles dGrid_Commandes.DoubleClick
        ' Current is Nothing when the grid has no current row, and the handler then does nothing.
        Dim com = DirectCast(Me.dBindCommandes.Current, Objets.Commande)
        If com Is Nothing Then Exit Sub

        Me.CursorSetHourglass()
        ' The dialog edits a copy, so the listed order changes only when CommandeUpdated replaces
        ' it. The handler is attached only for the lifetime of the modal dialog.
        Using moreInfos As New MajCommande(com.Copy(), Me._FactureUIWorker)
            AddHandler moreInfos.CommandeUpdated, AddressOf Me.CommandeUpdated
            moreInfos.ShowDialog(GallaTor.Winforms.Core.InitialFormPosition.ChildFormCenter, Me)
            RemoveHandler moreInfos.CommandeUpdated, AddressOf Me.CommandeUpdated
        End Using
        Me.CursorSetDefaut()
    End Sub
#End Region

#Region "Grid : Gestion auto des coches dans le grid"
    ''' <summary>
    ''' Commits a checkbox edit immediately. Without this, the Selected value would stay in edit
    ''' mode until the cell loses focus, and the counts and button states would lag one click
    ''' behind.
    ''' </summary>
    Private Sub dGrid_Commandes_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles dGrid_Commandes.CurrentCellDirtyStateChanged
        Dim sndr = DirectCast(sender, GallaTor.Winforms.Krypton.Controls.DataGridView)
        'Modification de sélection d'un objet / validation de la valeur d'une checkbox.
        If TypeOf sndr.CurrentCell Is System.Windows.Forms.DataGridViewCheckBoxCell Then
            Me.dGrid_Commandes.CommitEdit(DataGridViewDataErrorContexts.Commit)
            Me.CompteElements()
            ' Repaints the current row after the commit.
            Me.dBindCommandes.ResetCurrentItem()
        End If
    End Sub

    Private Sub dGrid_Commandes_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles dGrid_Commandes.DataError
        ' Only errors raised while displaying values are cancelled, which hides the grid's default
        ' error dialog. Errors in other contexts are still reported.
        If e.Context = DataGridViewDataErrorContexts.Display Then e.Cancel = True
    End Sub

    ''' <summary>
    ''' Greys out and centres cells whose column does not apply to the row's order. Negative indexes
    ''' mean header cells, which are left alone.
    ''' </summary>
    Private Sub dGrid_Commandes_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles dGrid_Commandes.CellFormatting
        'Ligne d'entête ou pied de grid
        If e.ColumnIndex >= 0 And e.RowIndex >= 0 Then
            Dim obj = DirectCast(Me.dGrid_Commandes.Rows(e.RowIndex).DataBoundItem, Objets.Commande)
            If obj IsNot Nothing Then
                ' The grey style is a copy of the cell's current style, so fonts and other
                ' settings are kept when it is applied.
                Dim backColor = New DataGridViewCellStyle(e.CellStyle)
                    backColor.BackColor = Color.FromArgb(200, 200, 200)
                    backColor.SelectionBackColor = Color.FromArgb(200, 200, 200)
                    backColor.ForeColor = Color.Black
                    backColor.SelectionForeColor = Color.Black

                backColor.Alignment = DataGridViewContentAlignment.MiddleCenter
                Select Case Me.dGrid_Commandes.Columns(e.ColumnIndex).Name
                    Case "Col_DateEditionRecu"
                        'Avoir : Pas de reçu...
                        If obj.TypeFacture <> "R" Then
                            e.CellStyle.ApplyStyle(backColor)
                        End If
                    Case "Col_DateEditBcFabricant"
                        If String.IsNullOrEmpty(obj.CodeFabricant) Then
                            e.CellStyle.ApplyStyle(backColor)
                        End If
                    Case "Col_NbCarnets"
                        If Not obj.CanHaveCarnets Then
                            e.CellStyle.ApplyStyle(backColor)
                        End If
                    Case "Col_AvecBouclesR97OC"
                        If Not obj.CanHaveBouclesR97OC Then
                            e.CellStyle.ApplyStyle(backColor)
                        End If
                End Select

            End If
        End If
    End Sub
#End Region

#Region " CommandeUpdated "
    ''' <summary>
    ''' The returned order is matched by its ObjectId Guid. Only a Modifie action replaces the
    ''' entry. If that order is no longer in the list, the handler exits before the deselection and
    ''' recount.
    ''' </summary>
    Private Sub CommandeUpdated(sender As Object, e As CommandeUpdatedEventArgs)
        'Mise à jour de la Commande Courante dans la liste des Commandes
        If Me._Commandes IsNot Nothing AndAlso e.CurrentCommande IsNot Nothing Then
            Dim index = Me._Commandes.FindObjectIndexByGuid(e.CurrentCommande.ObjectId)
            If e.Action = GallaTor.Objets.Core.ActionRealiseSurObjet.Modifie Then
                If index = -1 Then Exit Sub
                Me._Commandes.Item(index) = e.CurrentCommande
            End If

            ' For any other action, the selection is still cleared and the counters are refreshed.
            Me._Commandes.SelectNone() 'Forçage de la désélection !
            Me.CompteElements() 'Mise à jour de l'entête dans le Grid
        End If
    End Sub
#End Region

#Region "Multiselection"
    ''' <summary>
    ''' Both multi-selection handlers change every item's flag and then recount, so the status text
    ''' and the buttons follow the new selection.
    ''' </summary>
    Private Sub MultiSel_Liste_SelectAll(sender As Object, e As EventArgs) Handles MultiSel_Liste.SelectAll
        Me._Commandes.SelectAll()
        Me.CompteElements()
    End Sub

    Private Sub MultiSel_Liste_SelectNone(sender As Object, e As EventArgs) Handles MultiSel_Liste.SelectNone
        Me._Commandes.SelectNone()
        Me.CompteElements()
    End Sub
#End Region

End Class
End Namespace
