' Order form whose validation requires a SecteurCL before the base checks run. It makes no article
' update of its own and uses the ControleLaitier editions for invoices.
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Objets.ModeleCommande
Imports GallaTor.Extensions
Imports GallaTor.UI.Core

Namespace Objets.ModeleCommande.FenbeLor
Public NotInheritable Class BonControleLaitierAutresFenbeLor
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
        Dim titreMessage As String = "Commande - Saisie incomplète [ID: {0}]".ToFormatInvariant(cde.IdCommande)
        Dim message As String

        ' An empty or Nothing SecteurCL warns the user and returns False without calling the base
        ' validation. Unlike BonControleLaitierFenbeLor, MoisCL is not checked here.
        If String.IsNullOrEmpty(cde.SecteurCL) = True Then
            message = "Le secteur CL est obligatoire pour une prestation Contrôle Laitier."
            UserMessage.MessageWarning(titreMessage, message)
            Return False
        End If

        Return MyBase.ValidateCommande(cde)
    End Function

    Protected Overrides Function LoadAvisPrelevement(ByVal fact As Facture) As System.Type
        Return GetType(Editions.Publipostages.FenbeLor.AvisPrelevementAutoControleLaitier)
    End Function

    Protected Overrides Function LoadRecu(ByVal fact As Facture) As System.Type
        Return GetType(Editions.Publipostages.FenbeLor.RecuControleLaitier)
    End Function

End Class
End Namespace
