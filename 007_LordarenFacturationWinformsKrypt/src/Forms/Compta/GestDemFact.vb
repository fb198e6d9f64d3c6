Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Winforms.Krypton.Controls
Imports GallaTor.Objets.Core
Imports GallaTor.UI.Core
Imports GallaTor.Winforms.Core
Imports Lordaren.Facturation.UIWorkers
Imports Lordaren.Bellemex.Process

Namespace Forms.Compta
''' <summary>
''' Lists the invoicing requests of one organisation and fiscal year, and keeps the list in step with
''' what ucMajDemFact validates, exports, prints or deletes.
''' </summary>
Partial Public NotInheritable Class GestDemFact

    ' Déclaration des données membres
    Private _DemFacts As DemandeFacturationCollection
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
    ''' The (tiers, anomaly) pairs the user chose to ignore, handed to the BELLEMEX export of the
    ''' request control.
    ''' </summary>
    Public Property IgnoredAnomaliesSet As AnomalieTiersSet
        Get
            Return Me.ucMajDemFact.IgnoredAnomaliesSet
        End Get
        Set(value As AnomalieTiersSet)
            Me.ucMajDemFact.IgnoredAnomaliesSet = value
        End Set
    End Property

    Private Sub For_FormLoaded(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.FormLoaded

        LoadDemFacts()

    End Sub

    Private Sub For_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        ' Charger les années
        Me.ctlAnnee.FillAnnees(2000)
        ' Initialisation du tableau des demandes
        Me.dGrid_DemFact.AutoGenerateColumns = False
        Me.dGrid_DemFact.DataSource = Me.dBind_DemFact
        Me.CompteElements()

        ' Connexion des événements
        Me.ConnectBaseFormEvents(Me.ucMajDemFact)

    End Sub

    Private Sub GestDemFact_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing

        ' Déconnexion des événements
        Me.DisconnectBaseFormEvents(Me.ucMajDemFact)

    End Sub

    Private Sub dGrid_DemFact_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles dGrid_DemFact.DoubleClick

        ' Récupérer la demande sélectionnée
        Dim demFact As DemandeFacturation = TryCast(Me.dBind_DemFact.Current, DemandeFacturation)

        If demFact IsNot Nothing Then
            Me.ucMajDemFact.LoadDemandeFacturation(demFact)
        End If

    End Sub

    Private Sub Btn_Fermer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_Fermer.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Does nothing until the form is loaded and both an organisation and a year are selected.
    ''' </summary>
    Private Sub LoadDemFacts()

        If Not Me.Loaded OrElse (Me.ctlAnnee.Annee Is Nothing OrElse Me.ctlOrganisme.Organisme Is Nothing) Then Return
        ' Charger les demandes de facturation pour l'organisme et l'année sélectionnés
        Me._DemFacts = DemandeFacturationCollection.Load(Me.ctlAnnee.Annee, Me.ctlOrganisme.Organisme, False, True, AddressOf HandleBaseFormEvents)
        If Me._DemFacts Is Nothing Then Me._DemFacts = DemandeFacturationCollection.NewInstance()
        Me.dBind_DemFact.DataSource = Me._DemFacts
        Me.CompteElements()

    End Sub

    Protected Overrides Sub OnCompteElements(e As EventArgs)

        MyBase.OnCompteElements(e)

        ' Afficher un message résumant l'action
        Me.StatusSetInfo(FormIcons.Information, "Nb demandes de facturation : {0}", {Me.dBind_DemFact.Count})

    End Sub

    Protected Overrides Sub BeginExecQueryAction(e As GallaTor.Data.BeginExecQueryEventArgs)

        MyBase.BeginExecQueryAction(e)
        Me.StatusSetInfo(FormIcons.Loupe, "Recherche des demandes de facturation ...")

    End Sub

    Protected Overrides Sub BeginLoadDataAction(e As GallaTor.Data.BeginLoadDataEventArgs)

        MyBase.BeginLoadDataAction(e)
        Me.StatusSetInfo(FormIcons.Import, "Chargement des demandes de facturation ...")

    End Sub

    Private Sub ucMajDemFact_DemandeFacturationUpdated(sender As Object, e As DemandeFacturationUpdatedEventArgs) Handles ucMajDemFact.DemandeFacturationUpdated

        If e.CurrentDemandeFacturation Is Nothing OrElse Me._DemFacts Is Nothing Then Return

        Dim idx As Integer = Me._DemFacts.FindObjectIndexByGuid(e.CurrentDemandeFacturation.ObjectId)
        If idx = -1 Then Return

        If e.Action = ActionRealiseSurObjet.Delete Then
            ' La demande supprimée quitte la liste
            Me._DemFacts.RemoveAt(idx)
        Else
            ' Remplacer l'objet dans la collection
            Me._DemFacts(idx) = e.CurrentDemandeFacturation
        End If

        Me.dBind_DemFact.ResetBindings(False)
        Me.CompteElements()

    End Sub

    ''' <summary>
    ''' Opens the window each button of the control asks for.
    ''' </summary>
    Private Sub ucMajDemFact_DemandeFacturationActionRequested(sender As Object, e As DemandeFacturationEventArgs) Handles ucMajDemFact.DemandeFacturationActionRequested

        If e.CurrentDemandeFacturation Is Nothing Then Return

        Select Case e.Action
            Case ControleDemandeFacturationAction.ShowDetailFactures
                Using frm As New DetailLot(e.CurrentDemandeFacturation, Me._FactureUIWorker)
                    frm.ShowDialog(InitialFormPosition.CenterParent, Me)
                End Using
            Case ControleDemandeFacturationAction.ShowDetailTitres
                Using frm As New DetailTitres(e.CurrentDemandeFacturation, Me._FactureUIWorker)
                    frm.ShowDialog(InitialFormPosition.CenterParent, Me)
                End Using
            Case ControleDemandeFacturationAction.ShowPrintFactures
                Using frm As New DetailFactPrint(e.CurrentDemandeFacturation, TypeFactDoc.DetailTitre, Me._FactureUIWorker)
                    frm.ShowDialog(InitialFormPosition.CenterParent, Me)
                End Using
            Case ControleDemandeFacturationAction.ShowPrintAvisPrelevement
                Using frm As New DetailFactPrint(e.CurrentDemandeFacturation, TypeFactDoc.AvisPrelevement, Me._FactureUIWorker)
                    frm.ShowDialog(InitialFormPosition.CenterParent, Me)
                End Using
        End Select

    End Sub

    Private Sub ctlAnnee_AnneeChanged(sender As Object, e As EventArgs) Handles ctlAnnee.AnneeChanged

        Me.ucMajDemFact.Reset()
        Me.LoadDemFacts()

    End Sub

    Private Sub ctlOrganisme_OrganismeChanged(sender As Object, e As EventArgs) Handles ctlOrganisme.OrganismeChanged

        Me.ucMajDemFact.Reset()
        Me.LoadDemFacts()

    End Sub

End Class
End Namespace
