' Order-form model for bovine ear tags. Before the base validation, it blocks an order when the
' ordering herd has no active bovine production. It links the resulting invoices to the bovine
' auto-debit notice and receipt types.
Imports GallaTor.Extensions
Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.Facturation.Objets

Namespace Objets.ModeleCommande.DalteRio
Public NotInheritable Class BonBouclesBovines
    Inherits ElevageDalteRioBonCommande

    Public Sub New(ByVal bon As BonCommande)
        MyBase.New(bon)
    End Sub

    Protected Overrides Sub InternalMajArticleSpecifique(ByVal cde As Commande)
    End Sub

    ''' <summary>
    ''' The species check applies only when the order's Tiers is a Cheptel. Other kinds of Tiers go
    ''' straight to the base validation.
    ''' </summary>
    Public Overrides Function ValidateCommande(ByVal cde As Commande) As Boolean
        If cde Is Nothing Then Throw New ArgumentNullException("cde")
        Dim cheptelTiers As Cheptel = TryCast(cde.Tiers, Cheptel)
        If (cheptelTiers IsNot Nothing) Then
            ' The warning title carries the order id, formatted with the invariant culture.
            Dim msgTitreBugware As String = "Commande - Saisie incomplète [ID: {0}]".ToFormatInvariant(cde.IdCommande)
            ' Without an active "B" production, the user gets a warning and the order is refused
            ' with False. In that case the base validation never runs.
            If (cheptelTiers.GetProductionActive("B") Is Nothing) Then
                GallaTor.UI.Core.UserMessage.MessageWarning(msgTitreBugware, "Le cheptel qui passe commande n'est pas actif au niveau de l'espèce bovine !")
                Return False
            End If
        End If
        Return MyBase.ValidateCommande(cde)
    End Function

    Protected Overrides Function LoadAvisPrelevement(ByVal fact As Facture) As System.Type
        Return GetType(Editions.Publipostages.DalteRio.AvisPrelevementAutoBovin)
    End Function

    Protected Overrides Function LoadRecu(ByVal fact As Facture) As System.Type
        Return GetType(Editions.Publipostages.DalteRio.RecuBovin)
    End Function
End Class
End Namespace
