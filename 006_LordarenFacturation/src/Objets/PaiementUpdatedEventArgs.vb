' Carries a Paiement and the action performed on it to handlers of payment creation, update or
' deletion events. The constructor throws on Nothing and stores what Paiement.Copy returns rather
' than the passed reference, and both values are then exposed read-only.
Namespace Objets
''' <summary>
''' Classe EventArgs utilisées pour les événements de 
''' création/modification/suppression d'objet métier Paiement
''' </summary>
<Diagnostics.DebuggerStepThrough()> _
Public NotInheritable Class PaiementUpdatedEventArgs
    Inherits EventArgs

#Region " Construction/Destruction de l'objet "
    Public Sub New(currentPaiement As Paiement, [action] As GallaTor.Objets.Core.ActionRealiseSurObjet)
        If currentPaiement Is Nothing Then Throw New ArgumentNullException("currentPaiement")
        Me._CurrentPaiement = currentPaiement.Copy
        Me._Action = [action]
    End Sub
#End Region

#Region " Implémentation de la propriété CurrentPaiement "
    Private _CurrentPaiement As Paiement
    Public ReadOnly Property CurrentPaiement() As Paiement
        Get
            Return Me._CurrentPaiement
        End Get
    End Property
#End Region

#Region " Implémentation de la propriété Action "
    Private _Action As GallaTor.Objets.Core.ActionRealiseSurObjet
    Public ReadOnly Property [Action]() As GallaTor.Objets.Core.ActionRealiseSurObjet
        Get
            Return Me._Action
        End Get
    End Property
#End Region

End Class
End Namespace
