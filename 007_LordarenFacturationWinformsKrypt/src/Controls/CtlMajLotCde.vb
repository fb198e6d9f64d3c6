Imports Lordaren.Facturation.Objets
Imports Lordaren.InterServices.Objets
Imports GallaTor.Objets.References
Imports GallaTor.Objets.Core
Imports GallaTor.UI.Core
Imports GallaTor.Extensions

Namespace Controls
''' <summary>
''' Edits one order batch at a time and reports the user's choice through LotCdeUpdated or
''' LotCdeActionRequested. Each button handler ends with Reset, so the host gets the batch only
''' through the event arguments.
''' </summary>
Public NotInheritable Class CtlMajLotCde
    Inherits GallaTor.Winforms.Krypton.Controls.KryptonUserControl

#Region "Propriétés"

    ''' <summary>
    ''' Declared WithEvents so a change of data state refreshes the buttons. Setting it to Nothing
    ''' also drops that handler.
    ''' </summary>
    Private WithEvents _Lot As LotCde

    ' Mode Création ou modification
    Private _Mode As ModeMajObjet

#End Region

#Region "Evènements"

    ''' <summary>
    ''' Raised on cancel with a Nothing batch. On create, modify or delete it carries the working
    ''' copy.
    ''' </summary>
    Public Event LotCdeUpdated As EventHandler(Of LotCdeUpdatedEventArgs)

    Private Sub OnLotCdeUpdated(ByVal e As LotCdeUpdatedEventArgs)
        RaiseEvent LotCdeUpdated(Me, e)
    End Sub

    Public Event LotCdeActionRequested As EventHandler(Of LotCdeEventArgs)

    Private Sub OnLotCdeActionRequested(ByVal e As LotCdeEventArgs)
        RaiseEvent LotCdeActionRequested(Me, e)
    End Sub

#End Region

#Region "Constructeurs"

    ''' <summary>
    ''' The constructor does not call MajCtl, so the designer's visibility applies until the first
    ''' Reset, LoadLotCde or NewLot.
    ''' </summary>
    Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        _Mode = ModeMajObjet.Consultation

    End Sub

#End Region

#Region "Méthodes"

    Public Sub Reset()
        _Lot = Nothing
        ' Setting the data source back to the type keeps the bindings' columns without an
        ' instance, so the bound fields stay attached but empty.
        dBindLot.DataSource = GetType(LotCde)
        _Mode = ModeMajObjet.Consultation
        MajCtl()
    End Sub

    Public Function LoadLotCde(ByVal lot As LotCde) As Boolean

        ' Eviter le recyclage du lot
        _Lot = Nothing

        LoadLotCde = False

        ' For Nothing this returns False with the control reset and empty.
        If lot Is Nothing Then
            Reset()
            Exit Function
        End If

        ' Par sécurité, on travaille sur une copie du lot à modifier
        _Lot = lot.Copy()
        ' Bound to the copy, so edits in the fields never reach the caller's object unless the
        ' host takes it from the event.
        dBindLot.DataSource = _Lot

        ' Si c'est un objet chargé, alors l'ID est affecté, on est donc en modification.
        _Mode = ModeMajObjet.Modification

        MajCtl()

        LoadLotCde = True

    End Function

    ''' <summary>
    ''' Démarrer la création d'un nouveau lot
    ''' </summary>
    Public Function NewLot(ByVal orga As Organisme, ByVal catLot As CategoriePrestation, ByVal an As Annee) As Boolean

        ' Reset comes first, so a rejected call leaves the control empty in Consultation mode.
        Call Reset()

        NewLot = False

        If orga Is Nothing Then Exit Function
        If catLot Is Nothing Then Exit Function
        If an Is Nothing Then Exit Function

        _Lot = New LotCde
        With _Lot
            .Annee = an
            .Organisme = orga
            .CategorieLot = catLot
        End With
        dBindLot.DataSource = _Lot

        ' Nouveau lot
        _Mode = ModeMajObjet.Creation

        MajCtl()

        NewLot = True

    End Function

    ''' <summary>
    ''' Initialiser le controle de mise à jour suivant l'état du lot
    ''' </summary>
    Private Sub MajCtl()

        Dim bState As Boolean = _Lot IsNot Nothing

        ' Rendre visible les champs adaptés
        Txt_Type.Visible = bState
        DtPick_DtCreation.Visible = bState
        Txt_RefExterne.Visible = bState
        Txt_Commentaire.Visible = bState

        Btn_Annuler.Visible = bState
        Btn_Modifier.Visible = bState
        Btn_Supprimer.Visible = bState
        Btn_Creer.Visible = bState
        btnCreerImprimer.Visible = bState
        Btn_PrintListe.Visible = bState
        Btn_ViewDetail.Visible = bState

        If bState = False Then
            ' Aucun lot à afficher
            Lbl_Titre.Text = "Mise à jour des caractéristiques du lot :   -  "
            lblId.Text = ""
            Exit Sub
        End If

        ' Rendre visibles et actifs les boutons en fonction de la situation du lot
        Btn_Modifier.Visible = (_Mode = ModeMajObjet.Modification)
        Btn_Supprimer.Visible = (_Mode = ModeMajObjet.Modification)
        Btn_PrintListe.Visible = (_Mode = ModeMajObjet.Modification)
        Btn_ViewDetail.Visible = (_Mode = ModeMajObjet.Modification)

        Btn_Creer.Visible = (_Mode = ModeMajObjet.Creation)
        btnCreerImprimer.Visible = (_Mode = ModeMajObjet.Creation)

        If _Mode = ModeMajObjet.Creation Then
            ' En création
            Lbl_Titre.Text = "Constitution d'un nouveau lot de commandes"
            lblId.Text = String.Empty
        Else
            ' En modification
            Lbl_Titre.Text = "Mise à jour des caractéristiques du lot : " & _Lot.LibelleNumeroLotComplet
            ' For example, an id of 42 gives "ID : 42".
            lblId.Text = "ID : {0}".ToFormatInvariant(_Lot.IdLotCommande)
        End If

    End Sub

    ''' <summary>
    ''' Annuler la création ou la modification en cours
    ''' </summary>
    Private Sub Annuler(ByVal allowClosing As Boolean)
        ' Uniquement avertir que tout est annulé pour fermer le contrôle

        OnLotCdeUpdated(New LotCdeUpdatedEventArgs(Nothing,
                                                   ActionRealiseSurObjet.Abandon, allowClosing))

    End Sub

    ''' <summary>
    ''' Enregistrer la modification du lot
    ''' </summary>
    Private Sub Modifier(ByVal allowClosing As Boolean)

        If _Lot Is Nothing Then Exit Sub
        ' A batch that fails validation raises no event, so the host never hears of the attempt.
        If _Lot.Validate() = False Then Exit Sub

        OnLotCdeUpdated(New LotCdeUpdatedEventArgs(_Lot,
                                                   ActionRealiseSurObjet.Modification, allowClosing))

    End Sub

    ''' <summary>
    ''' Créer un nouveau lot
    ''' </summary>
    Private Sub Creer(ByVal allowClosing As Boolean)

        If _Lot Is Nothing Then Exit Sub
        If _Lot.Validate() = False Then Exit Sub

        OnLotCdeUpdated(New LotCdeUpdatedEventArgs(_Lot,
                                                   ActionRealiseSurObjet.Creation, allowClosing))

    End Sub

    ''' <summary>
    ''' Demander la suppression d'un lot de commandes
    ''' </summary>
    Private Sub Supprimer(ByVal allowClosing As Boolean)

        If _Lot Is Nothing Then Exit Sub

        ' Any answer other than Non goes on to delete.
        If UserMessage.MessageQuestion(MessageQuestionType.YesNo,
                                       "AVERTISSEMENT !",
                                       "Vous êtes sur le point de supprimer le lot de commandes <" & _Lot.LibelleNumeroLotComplet & ">." & Environment.NewLine &
                                       "Si vous validez cette suppression, seul le lot sera supprimé et les commandes rattachées prendront de nouveau le statut <en cours>." & Environment.NewLine &
                                       "Voulez-vous vraiment supprimer ce lot ?") = UserMessageResponse.Non Then Exit Sub

        ' Le lot est directement supprimé de la BDD
        _Lot.Delete()

        ' Raised after Delete, so the host receives a batch that is already gone from the
        ' database.
        OnLotCdeUpdated(New LotCdeUpdatedEventArgs(_Lot, ActionRealiseSurObjet.Suppression, allowClosing))

    End Sub

    ''' <summary>
    ''' Imprimer le lot de commandes
    ''' </summary>
    Private Sub Imprimer()

        If _Lot Is Nothing Then Exit Sub

        Using etat As Facturation.Winforms.Krypton.Forms.Editions.PrintEtatLotCommandes =
                  New Facturation.Winforms.Krypton.Forms.Editions.PrintEtatLotCommandes(_Lot,
                                                                                        "Facturation - Commandes - Impression d'un lot",
                                                                                        Global.Lordaren.Facturation.Editions.Etats.TriListe.NumPieceComptable)
            ' The dialog is modal, so the caller's Reset only runs once printing is closed.
            etat.ShowDialog(Global.GallaTor.Winforms.Core.InitialFormPosition.CenterParent, Me.ParentForm)
        End Using

    End Sub

    ''' <summary>
    ''' Provoquer l'affichage de la liste des commandes
    ''' </summary>
    Private Sub ViewDetail()
        If _Lot Is Nothing Then Exit Sub
        OnLotCdeActionRequested(New LotCdeEventArgs(_Lot, ControleLotCdeAction.ShowCommandes))
    End Sub

    ''' <summary>
    ''' Provoquer la fermeture du formulaire parent
    ''' </summary>
    Private Sub CloseParent()
        If _Lot Is Nothing Then Exit Sub
        OnLotCdeActionRequested(New LotCdeEventArgs(_Lot, ControleLotCdeAction.Close))
    End Sub

#End Region

#Region "Gestionnaires d'évènements"

    Private Sub Btn_Annuler_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_Annuler.Click
        Call Annuler(True)
        Reset()
    End Sub

    Private Sub Btn_Modifier_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_Modifier.Click
        If _Lot IsNot Nothing AndAlso _Lot.Validate() = False Then Exit Sub
        Call Modifier(True)
        Reset()
    End Sub

    Private Sub Btn_Creer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_Creer.Click
        If _Lot IsNot Nothing AndAlso _Lot.Validate() = False Then Exit Sub
        Call Creer(True)
        Reset()
    End Sub

    Private Sub Btn_Supprimer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_Supprimer.Click
        Call Supprimer(True)
        Reset()
    End Sub

    Private Sub Btn_PrintListe_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_PrintListe.Click
        Call Imprimer()
        Reset()
    End Sub

    Private Sub btnCreerImprimer_Click(sender As Object, e As EventArgs) Handles btnCreerImprimer.Click
        If _Lot Is Nothing OrElse _Lot.Validate() = False Then Exit Sub
        ' Créer sans fermer pour permettre une mise à jour dans l'objet _Lot
        Call Creer(False)
        ' Si un enregistrement créé, on imprime
        If _Lot.DataState <> DataState.Added Then
            ' Si la sauvegarde s'est bien passée
            _Lot.Reload() ' Récupérer l'ID affecté
            ' Et on imprime...
            Imprimer()
        Else
            Exit Sub
        End If
        ' This runs after the print step once the save succeeded. It only raises Close while
        ' _Lot is still set, so it must stay before Reset.
        CloseParent()
        Reset()
    End Sub

    Private Sub Btn_ViewDetail_Click(sender As Object, e As EventArgs) Handles Btn_ViewDetail.Click
        Call ViewDetail()
        Reset()
    End Sub

    ''' <summary>
    ''' Any data state change, such as after a save or a reload, reapplies the mode-based button
    ''' visibility.
    ''' </summary>
    Private Sub _Lot_DataStateChanged(ByVal sender As Object,
                                      ByVal e As DataStateChangedEventArgs) Handles _Lot.DataStateChanged
        MajCtl()
    End Sub

#End Region

End Class
End Namespace
