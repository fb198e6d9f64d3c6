' Order form that recalculates no articles, asks the user before invoicing a cheptel with neither
' an "O" nor a "C" production active (the message names these the ovine and caprine species), and
' selects the AvisPrelevementAutoOvinCaprin and RecuOvinCaprin editions. The cheque-return letter
' and title detail come from ElevageQuareliaBonCommande.
Imports GallaTor.Extensions
Imports chc = Lordaren.Elevage.Objets.Belterex
Imports chf = Lordaren.Facturation.Objets
Imports chfe = Lordaren.Facturation.Editions.Publipostages

Namespace Objets.ModeleCommande.Quarelia

    Public NotInheritable Class BonInterventionsOC

        Inherits ElevageQuareliaBonCommande

        Public Sub New(ByVal bon As BonCommande)
            MyBase.New(bon)

        End Sub

        ''' <summary>
        ''' Left empty, so quantities stay exactly as entered when articles change.
        ''' </summary>
        Protected Overrides Sub InternalMajArticleSpecifique(ByVal cde As chf.Commande)
        End Sub

        Public Overrides Function ValidateCommande(ByVal cde As Lordaren.Facturation.Objets.Commande) As Boolean
            If (cde Is Nothing) Then Throw New ArgumentNullException("cde")

            ' Only a Tiers that is a Cheptel is checked; any other Tiers, or none, goes straight
            ' to the base validation.
            Dim cheptel As chc.Cheptel = TryCast(cde.Tiers, chc.Cheptel)
            If (cheptel IsNot Nothing) Then
                Dim strMessage As String = "Commande - Saisie incomplète [ID: {0}]".ToFormatInvariant(cde.IdCommande)

                Dim prodO As chc.PeriodeProduction = cheptel.GetProductionActive("O")
                Dim prodC As chc.PeriodeProduction = cheptel.GetProductionActive("C")

                If (prodO Is Nothing) And (prodC Is Nothing) Then
                    ' With neither code active, the user's Yes/No answer is returned as the
                    ' result, so the base validation runs only when at least one production is
                    ' active.
                    Return GallaTor.UI.Core.UserMessage.MessageQuestion(GallaTor.UI.Core.MessageQuestionType.YesNo, strMessage, "Le cheptel qui passe commande n'est pas actif au niveau de l'espèce ovine et caprine." & Environment.NewLine & "Voulez-vous quand-même facturer ce cheptel ?") = GallaTor.UI.Core.UserMessageResponse.Yes
                End If
            End If

            Return MyBase.ValidateCommande(cde)
        End Function

        Protected Overrides Function LoadAvisPrelevement(fact As Facture) As Type
            Return GetType(Editions.Publipostages.Quarelia.AvisPrelevementAutoOvinCaprin)
        End Function

        Protected Overrides Function LoadRecu(fact As Facture) As Type
            Return GetType(Editions.Publipostages.Quarelia.RecuOvinCaprin)
        End Function

    End Class

End Namespace
