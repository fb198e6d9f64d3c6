Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Winforms.Krypton.Controls
Imports System.ComponentModel
Imports GallaTor.Objets.Core
Imports GallaTor.UI.Core
Imports GallaTor.Winforms.Core
Imports GallaTor.Winforms.Krypton.Forms
Imports Lordaren.Facturation.UIWorkers

Namespace Forms.Compta
''' <summary>
''' Lists the payment batches of one organisation and fiscal year, and keeps the list in step with
''' changes made in ucMajLotPaiements.
''' </summary>
Public NotInheritable Class GestLotsPaiements
    Inherits BaseForm

    ' Déclaration des données membres
    Private _Lots As LotPaiementsCollection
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


    ''' <summary>
    ''' The first load is done here, not in For_Load, because LoadLots returns early while the form
    ''' is not yet loaded.
    ''' </summary>
    Private Sub For_FormLoaded(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.FormLoaded

        LoadLots()

    End Sub

    Private Sub For_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        ' Charger les années
        Me.ctlAnnee.FillAnnees(2000)
        ' Mise à jour de l'interface
        Me.MajAffiche()
        ' Initialisation du tableau des lots
        InitLots()

        ' Initialisation des objets à lier aux contrôles
        Me.dBind_Lots.DataSource = Me._Lots

        ' Connexion des événements
        Me.ConnectBaseFormEvents(Me.ucMajLotPaiements)

    End Sub

    ''' <summary>
    ''' Matches ConnectBaseFormEvents in For_Load so that the control's events stop reaching this
    ''' form once it closes.
    ''' </summary>
    Private Sub GestLotsPaiements_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing

        ' Déconnexion des événements
        Me.DisconnectBaseFormEvents(Me.ucMajLotPaiements)

    End Sub

    Private Sub dGrid_Cotisations_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles dGrid_Bordereaux.DoubleClick

        ' Récupérer le lot sélectionné
        Dim lot As LotPaiements = TryCast(Me.dBind_Lots.Current, LotPaiements)

        If lot IsNot Nothing Then
            ' A double-click with no current row does nothing.
            Me.ucMajLotPaiements.LoadLot(lot)
        End If

    End Sub


    Private Sub Btn_Fermer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_Fermer.Click

        Me.Close()

    End Sub

    Private Sub InitLots()

        ' Initialiser le tableau de lots
        Me.dGrid_Bordereaux.AutoGenerateColumns = False
        Me.dGrid_Bordereaux.DataSource = Me.dBind_Lots

    End Sub

    Private Sub MajAffiche()

        ' Mettre à jour le compteur d'éléments
        Me.CompteElements()

    End Sub

    ''' <summary>
    ''' When nothing is selected, the control receives empty codes rather than Nothing.
    ''' </summary>
    Private Sub ConnectUserControlProps()

        ' Connecter les propriétés du contrôle utilisation lots de paiements
        ucMajLotPaiements.CodeAnnee = If(Me.ctlAnnee.Annee Is Nothing, String.Empty, Me.ctlAnnee.Annee.Notation2Chiffres)
        ucMajLotPaiements.CodeOrganisme = If(Me.ctlOrganisme.Organisme Is Nothing, String.Empty, Me.ctlOrganisme.Organisme.IdOrganisme)

    End Sub

    ''' <summary>
    ''' Does nothing until the form is loaded and both an organisation and a year are selected, so
    ''' selector changes made during startup fire no query.
    ''' </summary>
    Private Sub LoadLots()

        ' Vérifier si les conditions permettent d'effectuer l'opération
        If Not Me.Loaded OrElse (Me.ctlAnnee.Annee Is Nothing OrElse Me.ctlOrganisme.Organisme Is Nothing) Then Return
        ' Charger les lots de paiements pour l'organisme sélectionné
        Me._Lots = LotPaiementsCollection.Load(Me.ctlAnnee.Annee, Me.ctlOrganisme.Organisme, True, True, AddressOf HandleBaseFormEvents)
        ' Rows are shown by LibelleNumeroLot, highest first. A null result becomes an empty
        ' collection, so later Insert and FindObjectIndexByGuid calls work on a list.
        Me._Lots = If(Me._Lots IsNot Nothing, LotPaiementsCollection.NewInstance(Me._Lots.OrderByDescending(Function(lot) lot.LibelleNumeroLot)), LotPaiementsCollection.NewInstance())
        Me.dBind_Lots.DataSource = Me._Lots
        ' Initialiser le tableau des lots
        InitLots()
        ' Compter le nombre de lots
        Me.MajAffiche()

    End Sub

    Protected Overrides Sub OnCompteElements(e As EventArgs)

        ' Appelée lors d'un compte d'éléments
        MyBase.OnCompteElements(e)

        ' Afficher un message résumant l'action
        Me.StatusSetInfo(FormIcons.Information, "Nb lots de paiements : {0}", {Me.dBind_Lots.Count})

    End Sub


    Protected Overrides Sub BeginExecQueryAction(e As GallaTor.Data.BeginExecQueryEventArgs)

        ' Appelée avant l'exécution d'une opération de recherche de données
        MyBase.BeginExecQueryAction(e)

        ' Afficher un message résumant l'action
        Me.StatusSetInfo(FormIcons.Loupe, "Recherche des lots de paiement ...")

    End Sub

    Protected Overrides Sub BeginLoadDataAction(e As GallaTor.Data.BeginLoadDataEventArgs)

        ' Appelée avant de charger les données
        MyBase.BeginLoadDataAction(e)

        ' Afficher un message résumant l'action
        Me.StatusSetInfo(FormIcons.Import, "Chargement des lots de paiement ...")

    End Sub


    Private Sub ucMajLotPaiements_LotPaiementsUpdated(sender As Object, e As LotPaiementsUpdatedEventArgs) Handles ucMajLotPaiements.LotPaiementsUpdated

        If e.CurrentLotPaiements Is Nothing Then Return

        If e.Action = ActionRealiseSurObjet.Ajout Then

            ' On insert le nouveau lot en haut
            Me._Lots.Insert(0, e.CurrentLotPaiements)
            ' The new batch is inserted at index 0, so this selects it.
            Me.dBind_Lots.Position = 0

        ElseIf e.Action = ActionRealiseSurObjet.Modification Then

            ' Remplacer l'objet dans la collection
            Dim idx As Integer = Me._Lots.FindObjectIndexByGuid(e.CurrentLotPaiements.ObjectId)
            ' A batch that is not in the list is ignored, and the count is not refreshed.
            If idx = -1 Then Return
            Me._Lots(idx) = e.CurrentLotPaiements

        ElseIf e.Action = ActionRealiseSurObjet.Suppression Then

            ' Supprimer l'objet
            Dim idx As Integer = Me._Lots.FindObjectIndexByGuid(e.CurrentLotPaiements.ObjectId)
            If idx = -1 Then Return
            Me._Lots.RemoveAt(idx)

        End If

        ' Makes the grid re-read every row after an in-place replacement or a removal. False means
        ' the columns are unchanged.
        Me.dBind_Lots.ResetBindings(False)
        Me.CompteElements()

    End Sub

    Private Sub ucMajLotPaiements_LotPaiementsActionRequested(sender As Object, e As LotPaiementsEventArgs) Handles ucMajLotPaiements.LotPaiementsActionRequested

        If e.CurrentLotPaiements Is Nothing Then Return

        If e.Action = ControleLotPaiementsAction.ShowDetailLotPaiement Then

            ' Afficher le détail de la sélection
            Using frmDetailsLot As New DetailLotPaiements(e.CurrentLotPaiements, Me._FactureUIWorker)

                frmDetailsLot.ShowDialog(InitialFormPosition.CenterParent, Me)

            End Using

            ' Mettre à jour la collection avec l'objet mis à jour
            Dim idx As Integer = Me._Lots.FindObjectIndexByGuid(e.CurrentLotPaiements.ObjectId)
            ' The entry is replaced with the object that was passed to the dialog, so changes made
            ' in the dialog appear in the list.
            If idx <> -1 Then Me._Lots(idx) = e.CurrentLotPaiements

        End If

    End Sub

    Private Sub ctlAnnee_AnneeChanged(sender As Object, e As EventArgs) Handles ctlAnnee.AnneeChanged

        ' connecter les propriétés
        Me.ConnectUserControlProps()
        ' Clears the batch being edited so it does not stay from the previous year. The codes are
        ' set first so the control already has the new year.
        Me.ucMajLotPaiements.Reset()
        ' Charger les lots pour l'année sélectionnée
        Me.LoadLots()

    End Sub

    Private Sub ctlOrganisme_OrganismeChanged(sender As Object, e As EventArgs) Handles ctlOrganisme.OrganismeChanged

        ' connecter les propriétés
        Me.ConnectUserControlProps()
        ' Clears the batch being edited so it does not stay from the previous organisation.
        Me.ucMajLotPaiements.Reset()
        ' Charger les lots sélectionné
        Me.LoadLots()

    End Sub

End Class
End Namespace
