Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Winforms.Krypton.Controls
Imports GallaTor.Objets.Core
Imports GallaTor.UI.Core
Imports GallaTor.Winforms.Core
Imports Lordaren.Facturation.UIWorkers

Namespace Forms.Commandes
''' <summary>
''' Lists the order batches of one organisation and year. Ctl_MajLotCde edits, deletes or prints the
''' batch double-clicked; its changes are saved here and the list kept in step. Batches are created
''' from the active orders (CreerLotCde).
''' </summary>
Partial Public NotInheritable Class LotCommandes

    ' Déclaration des données membres
    Private _Lots As LotCdeCollection
    Private ReadOnly _FactureUIWorker As IEditionFactureUIWorker

#Region "Constructeurs"

    Public Sub New(factureUIWorker As IEditionFactureUIWorker)
        MyBase.New()

        'Pour prendre en charge le Concepteur Windows Form
        Me.InitializeComponent()

        If factureUIWorker Is Nothing Then
            Throw New ArgumentNullException(NameOf(factureUIWorker))
        End If

        ' Enregistrement de la référence au UIWorker
        Me._FactureUIWorker = factureUIWorker

    End Sub

#End Region

    Private Sub For_FormLoaded(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.FormLoaded

        LoadLots()

    End Sub

    Private Sub For_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        ' Charger les années
        Me.ctlAnnee.FillAnnees(2000)
        ' Initialisation du tableau des lots
        Me.dGrid_Lots.AutoGenerateColumns = False
        Me.dGrid_Lots.DataSource = Me.dBind_Lots
        Me.Ctl_MajLotCde.Reset()
        Me.CompteElements()

        ' Connexion des événements
        Me.ConnectBaseFormEvents(Me.Ctl_MajLotCde)

    End Sub

    Private Sub LotCommandes_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing

        ' Déconnexion des événements
        Me.DisconnectBaseFormEvents(Me.Ctl_MajLotCde)

    End Sub

    Private Sub dGrid_Lots_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles dGrid_Lots.DoubleClick

        ' Récupérer le lot sélectionné
        Dim lot As LotCde = TryCast(Me.dBind_Lots.Current, LotCde)

        If lot IsNot Nothing Then
            Me.Ctl_MajLotCde.LoadLotCde(lot)
        End If

    End Sub

    Private Sub Btn_Fermer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_Fermer.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Does nothing until the form is loaded and both an organisation and a year are selected.
    ''' </summary>
    Private Sub LoadLots()

        If Not Me.Loaded OrElse (Me.ctlAnnee.Annee Is Nothing OrElse Me.ctlOrganisme.Organisme Is Nothing) Then Return
        ' Charger les lots de commandes pour l'organisme et l'année sélectionnés
        Me._Lots = LotCdeCollection.Load(Me.ctlOrganisme.Organisme, Me.ctlAnnee.Annee, AddressOf HandleBaseFormEvents)
        If Me._Lots Is Nothing Then Me._Lots = LotCdeCollection.NewInstance()
        Me.dBind_Lots.DataSource = Me._Lots
        Me.CompteElements()

    End Sub

    Protected Overrides Sub OnCompteElements(e As EventArgs)

        MyBase.OnCompteElements(e)

        ' Afficher un message résumant l'action
        Me.StatusSetInfo(FormIcons.Information, "Nb lots de commandes : {0}", {Me.dBind_Lots.Count})

    End Sub

    Protected Overrides Sub BeginExecQueryAction(e As GallaTor.Data.BeginExecQueryEventArgs)

        MyBase.BeginExecQueryAction(e)
        Me.StatusSetInfo(FormIcons.Loupe, "Recherche des lots de commandes ...")

    End Sub

    Protected Overrides Sub BeginLoadDataAction(e As GallaTor.Data.BeginLoadDataEventArgs)

        MyBase.BeginLoadDataAction(e)
        Me.StatusSetInfo(FormIcons.Import, "Chargement des lots de commandes ...")

    End Sub

    ''' <summary>
    ''' The control hands over its working copy of the batch: a modified or deleted copy is saved here,
    ''' and the list takes it in place of the row, or drops the row.
    ''' </summary>
    Private Sub Ctl_MajLotCde_LotCdeUpdated(sender As Object, e As LotCdeUpdatedEventArgs) Handles Ctl_MajLotCde.LotCdeUpdated

        If e.CurrentLotCde Is Nothing Then Return
        If e.Action <> ActionRealiseSurObjet.Modification AndAlso e.Action <> ActionRealiseSurObjet.Suppression Then Return

        If Not e.CurrentLotCde.SaveToDatabase() Then
            UserMessage.MessageCritical("Erreur lors de l'enregistrement du lot !", "Le lot de commandes <" & e.CurrentLotCde.LibelleNumeroLotComplet & "> n'a pas pu être enregistré en base de données.")
            Return
        End If

        If Me._Lots Is Nothing Then Return
        Dim idx As Integer = Me._Lots.FindObjectIndexByGuid(e.CurrentLotCde.ObjectId)
        If idx = -1 Then Return

        If e.Action = ActionRealiseSurObjet.Suppression Then
            Me._Lots.RemoveAt(idx)
        Else
            Me._Lots(idx) = e.CurrentLotCde
        End If

        Me.dBind_Lots.ResetBindings(False)
        Me.CompteElements()

    End Sub

    Private Sub Ctl_MajLotCde_LotCdeActionRequested(sender As Object, e As LotCdeEventArgs) Handles Ctl_MajLotCde.LotCdeActionRequested

        If e.CurrentLotCde Is Nothing Then Return

        If e.Action = ControleLotCdeAction.ShowCommandes Then
            ' Afficher les commandes du lot
            Using frm As New DetailCommandes(e.CurrentLotCde, Me._FactureUIWorker)
                frm.ShowDialog(InitialFormPosition.CenterParent, Me)
            End Using
        End If

    End Sub

    Private Sub ctlAnnee_AnneeChanged(sender As Object, e As EventArgs) Handles ctlAnnee.AnneeChanged

        Me.Ctl_MajLotCde.Reset()
        Me.LoadLots()

    End Sub

    Private Sub ctlOrganisme_OrganismeChanged(sender As Object, e As EventArgs) Handles ctlOrganisme.OrganismeChanged

        Me.Ctl_MajLotCde.Reset()
        Me.LoadLots()

    End Sub

End Class
End Namespace
