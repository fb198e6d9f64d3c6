' Order form whose validation asks the user to confirm billing when a Cheptel third party has no
' active production period for either O or C. It makes no article update and uses the
' AvisPrelevementAutoOvinCaprin and RecuOvinCaprin editions.
Imports GallaTor.Extensions
Imports GallaTor.UI.Core

Imports Lordaren.Elevage.Objets.Belterex

Imports Lordaren.Facturation.Objets
Namespace Objets.ModeleCommande.FenbeLor
Public NotInheritable Class BonInterventionsOCFenbeLor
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
        Dim ch As Cheptel = TryCast(cde.Tiers, Cheptel)

        If ch IsNot Nothing Then
            Dim titreMessage As String = "Commande - Saisie incomplète [ID: {0}]".ToFormatInvariant(cde.IdCommande)

            Dim prOv As PeriodeProduction = ch.GetProductionActive("O")
            Dim prCap As PeriodeProduction = ch.GetProductionActive("C")

            ' The question appears only when both periods are missing; a cheptel active in C alone
            ' goes straight to the base validation.
            If prOv Is Nothing And prCap Is Nothing Then
                ' The answer is the final result: Yes returns True without running
                ' MyBase.ValidateCommande, and any other response returns False.
                Return UserMessage.MessageQuestion(MessageQuestionType.YesNo, titreMessage, _
                                    "Le cheptel qui passe commande n'est pas actif au niveau de l'espèce ovine et caprine." & Environment.NewLine & _
                                    "Voulez-vous quand-même facturer ce cheptel ?") = UserMessageResponse.Yes
            End If
        End If

        Return MyBase.ValidateCommande(cde)
    End Function

    Protected Overrides Function LoadAvisPrelevement(ByVal fact As Facture) As System.Type
        Return GetType(Editions.Publipostages.FenbeLor.AvisPrelevementAutoOvinCaprin)
    End Function

    Protected Overrides Function LoadRecu(ByVal fact As Facture) As System.Type
        Return GetType(Editions.Publipostages.FenbeLor.RecuOvinCaprin)
    End Function
End Class
End Namespace
