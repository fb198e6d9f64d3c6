' Order form that recalculates no articles, asks before invoicing a cheptel without an active "B"
' production (the message names it the bovine species), and selects the AvisPrelevementAutoBovin
' and RecuBovin editions for invoices.
Imports GallaTor.Extensions
Imports chc = Lordaren.Elevage.Objets.Belterex
Imports chf = Lordaren.Facturation.Objets
Imports chfe = Lordaren.Facturation.Editions.Publipostages

Namespace Objets.ModeleCommande.Quarelia

    Public NotInheritable Class BonIpgBovins

        Inherits ElevageQuareliaBonCommande

        Public Sub New(ByVal bon As BonCommande)
            MyBase.New(bon)

        End Sub

        Protected Overrides Sub InternalMajArticleSpecifique(ByVal cde As chf.Commande)
        End Sub

        Public Overrides Function ValidateCommande(ByVal cde As Lordaren.Facturation.Objets.Commande) As Boolean
            If (cde Is Nothing) Then Throw New ArgumentNullException("cde")

            ' A Tiers that is not a Cheptel skips the production check, and only the base rules
            ' apply.
            Dim cheptel As chc.Cheptel = TryCast(cde.Tiers, chc.Cheptel)
            If (cheptel IsNot Nothing) Then
                Dim strMessage As String = "Commande - Saisie incomplète [ID: {0}]".ToFormatInvariant(cde.IdCommande)

                If (cheptel.GetProductionActive("B") Is Nothing) Then
                    ' The Yes/No answer becomes the result directly, so the base validation is not
                    ' reached in this case.
                    Return GallaTor.UI.Core.UserMessage.MessageQuestion(GallaTor.UI.Core.MessageQuestionType.YesNo, strMessage, "Le cheptel qui passe commande n'est pas actif au niveau de l'espèce bovine." & Environment.NewLine & "Voulez-vous quand-même facturer ce cheptel ?") = GallaTor.UI.Core.UserMessageResponse.Yes
                End If
            End If

            Return MyBase.ValidateCommande(cde)
        End Function

        Protected Overrides Function LoadAvisPrelevement(fact As Facture) As Type
            ' The invoice argument is not read, so every invoice of this form gets the same
            ' edition type.
            Return GetType(Editions.Publipostages.Quarelia.AvisPrelevementAutoBovin)
        End Function

        Protected Overrides Function LoadRecu(fact As Facture) As Type
            Return GetType(Editions.Publipostages.Quarelia.RecuBovin)
        End Function

    End Class

End Namespace
