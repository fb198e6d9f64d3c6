' Order form whose validation checks, when the third party is a Cheptel, that a production period
' is active for code B before the base validation runs. It makes no article update and uses the
' AvisPrelevementAutoBovin and RecuBovin editions, which it shares with BonIpgBovinsFenbeLor.
Imports GallaTor.Extensions
Imports GallaTor.UI.Core

Imports Lordaren.Elevage.Objets.Belterex

Imports Lordaren.Facturation.Objets
Namespace Objets.ModeleCommande.FenbeLor
Public NotInheritable Class BonInterventionsBovinsFenbeLor
    Inherits ElevageFenbeLorBonCommande

#Region " Constructeur "

    Public Sub New(ByVal bon As BonCommande)
        MyBase.New(bon)
    End Sub

#End Region

    Protected Overrides Sub InternalMajArticleSpecifique(ByVal cde As Commande)
    End Sub

    ''' <summary>
    ''' A third party that is not a Cheptel skips the species check. When "B" has no active period,
    ''' the user is asked to confirm; No rejects the order and Yes continues to base validation.
    ''' </summary>
    Public Overrides Function ValidateCommande(ByVal cde As Commande) As Boolean
        If cde Is Nothing Then Throw New ArgumentNullException("cde")
        Dim ch As Cheptel = TryCast(cde.Tiers, Cheptel)

        If ch IsNot Nothing Then
            Dim titreMessage As String = "Commande - Saisie incomplète [ID: {0}]".ToFormatInvariant(cde.IdCommande)
            ' The question is asked again on every validation call for as long as no B period is
            ' active.
            Dim pr As PeriodeProduction = ch.GetProductionActive("B")

            If pr Is Nothing Then
                ' Any response other than Yes returns False. With Yes, the code falls through to
                ' MyBase.ValidateCommande, unlike BonIpgBovinsFenbeLor, which returns True
                ' directly.
                If UserMessage.MessageQuestion(MessageQuestionType.YesNo, titreMessage, _
                                    "Le cheptel qui passe commande n'est pas actif au niveau de l'espèce bovine " & Environment.NewLine & _
                                    "Voulez-vous quand-même facturer ce cheptel ?") <> UserMessageResponse.Yes Then Return False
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
