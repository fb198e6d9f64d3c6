' Order form whose validation asks for confirmation when a Cheptel third party has no active B
' production period. It makes no article update and shares the AvisPrelevementAutoBovin and
' RecuBovin editions with BonInterventionsBovinsFenbeLor.
Imports GallaTor.Extensions
Imports GallaTor.UI.Core

Imports Lordaren.Elevage.Objets.Belterex

Imports Lordaren.Facturation.Objets
Namespace Objets.ModeleCommande.FenbeLor
Public NotInheritable Class BonIpgBovinsFenbeLor
    Inherits ElevageFenbeLorBonCommande

#Region " Constructeur "

    Public Sub New(ByVal bon As BonCommande)
        MyBase.New(bon)
    End Sub

#End Region

    Protected Overrides Sub InternalMajArticleSpecifique(ByVal cde As Commande)
    End Sub

    Public Overrides Function ValidateCommande(ByVal cde As Commande) As Boolean
        If cde Is Nothing Then Throw New ArgumentNullException("cde")
        ' A Tiers that is not a Cheptel gives Nothing here and goes straight to the base
        ' validation.
        Dim ch As Cheptel = TryCast(cde.Tiers, Cheptel)

        If ch IsNot Nothing Then
            Dim titreMessage As String = "Commande - Saisie incomplète [ID: {0}]".ToFormatInvariant(cde.IdCommande)
            Dim pr As PeriodeProduction = ch.GetProductionActive("B")

            If pr Is Nothing Then
                ' The answer ends validation: Yes returns True with the base checks skipped, and
                ' any other response returns False.
                Return UserMessage.MessageQuestion(MessageQuestionType.YesNo, titreMessage, _
                                    "Le cheptel qui passe commande n'est pas actif au niveau de l'espèce bovine." & Environment.NewLine & _
                                    "Voulez-vous quand-même facturer ce cheptel ?") = UserMessageResponse.Yes
            End If
        End If

        Return MyBase.ValidateCommande(cde)
    End Function

    Protected Overrides Function LoadAvisPrelevement(ByVal fact As Facture) As System.Type
        Return GetType(Editions.Publipostages.FenbeLor.AvisPrelevementAutoBovin)
    End Function

    Protected Overrides Function LoadRecu(ByVal fact As Facture) As System.Type
        Return GetType(Editions.Publipostages.FenbeLor.RecuBovin)
    End Function
End Class
End Namespace
