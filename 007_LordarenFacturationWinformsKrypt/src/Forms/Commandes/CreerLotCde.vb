' Creates a new order batch for a given organism, category and year, using an embedded editing
' control for the input. On load, the control starts a new batch from the values stored by the
' constructor. The form then reacts to the control's events. A close request or a Validation
' closes the form. A Creation adds the orders given to the constructor, saves the batch, reloads
' it and reports the result. The form closes after that only when the control allows it.
Imports GallaTor.UI.Core
Imports GallaTor.Extensions
Imports Lordaren.Facturation.Winforms.Krypton.Controls
Imports Lordaren.Facturation.Objets
Imports Lordaren.InterServices.Objets

Namespace Forms.Commandes
Public Class CreerLotCde

    Private ReadOnly _Annee As GallaTor.Objets.References.Annee
    Private ReadOnly _Organisme As Lordaren.InterServices.Objets.Organisme
    Private ReadOnly _CategorieLot As CategoriePrestation
    ''' <summary>
    ''' Orders added to the batch once it is created. Nothing is accepted and means no orders are
    ''' added.
    ''' </summary>
    Private ReadOnly _Commandes As CommandeCollection

#Region "Constructeurs"

    Public Sub New(ByVal orga As Lordaren.InterServices.Objets.Organisme, ByVal catLot As CategoriePrestation, ByVal an As GallaTor.Objets.References.Annee, ByVal commandes As CommandeCollection)
        MyBase.New()
        InitializeComponent()
        _Annee = an
        _Organisme = orga
        _Commandes = commandes
        _CategorieLot = catLot
    End Sub

#End Region

#Region "Evènements"

    Private Sub For_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ShowBanniere = True
        ShowStatusStrip = False
        Ctl_MajLotCde.NewLot(_Organisme, _CategorieLot, _Annee)
    End Sub

    Private Sub Ctl_MajLotCde_LotCdeActionRequested(ByVal sender As Object, ByVal e As LotCdeEventArgs) Handles Ctl_MajLotCde.LotCdeActionRequested
        If e.Action = ControleLotCdeAction.Close Then Close()
    End Sub

    Private Sub Ctl_MajLotCde_LotCdeUpdated(ByVal sender As Object, ByVal e As LotCdeUpdatedEventArgs) Handles Ctl_MajLotCde.LotCdeUpdated
        If e.Action = GallaTor.Objets.Core.ActionRealiseSurObjet.Validation Then
            Close()
        Else
            ' Orders are attached only when the control reports a creation. A Validation action closes
            ' above without attaching them, and a null collection skips this step.
            If _Commandes IsNot Nothing AndAlso e.CurrentLotCde IsNot Nothing AndAlso e.Action = GallaTor.Objets.Core.ActionRealiseSurObjet.Creation Then
                For Each comm As Commande In _Commandes
                    e.CurrentLotCde.Commandes.Add(comm)
                Next
                ' The orders are added in memory first, and this single save stores them. If the
                ' save fails, the form stays open and only an error message appears.
                If e.CurrentLotCde.SaveToDatabase Then
                    ' The reload happens before the message, so the batch label and order count
                    ' shown are read after the save.
                    e.CurrentLotCde.Reload()
                    GallaTor.UI.Core.UserMessage.MessageInformation("Lot <" & e.CurrentLotCde.LibelleNumeroLotComplet & "> créé !", "Le lot de commande <" & e.CurrentLotCde.LibelleNumeroLotComplet & "> a été créé avec succès. Il comprend " & e.CurrentLotCde.NombreCommandes.ToNumberInvariantString & " commande(s).")
                    If e.AllowClosing Then
                        Close()
                    End If
                Else
                    UserMessage.MessageCritical("Erreur lors de la création du lot !", "Le lot de commande n'a pas pu être crée suite à une erreur lors de l'enregistrement en base de données.")
                End If
            End If
        End If

    End Sub

#End Region

End Class
End Namespace
