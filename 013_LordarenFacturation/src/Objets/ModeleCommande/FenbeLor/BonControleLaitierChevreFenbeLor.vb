' Order form whose validation, for an Annee of 2008 or later, first requires a SecteurCL, a MoisCL
' other than 00 and a reference period ending before the creation date. Only then does it hand
' over to the base validation. Each failed check warns the user under its own title and returns
' False. The form makes no article update and uses the ControleLaitier editions.
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Objets.ModeleCommande
Imports GallaTor.Extensions
Imports GallaTor.UI.Core

Namespace Objets.ModeleCommande.FenbeLor
Public NotInheritable Class BonControleLaitierChevreFenbeLor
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
        Dim titreMessage2 As String = "Commande - Saisie non valide [ID: {0}]".ToFormatInvariant(cde.IdCommande)
        Dim message As String

        ' Orders of an earlier Annee skip all three checks and go straight to the base validation.
        If cde.Annee >= 2008 Then
            If String.IsNullOrEmpty(cde.SecteurCL) = True Then
                message = "Le secteur CL est obligatoire pour une prestation Contrôle Laitier."
                UserMessage.MessageWarning(titreMessage, message)
                Return False
            End If

            If cde.MoisCL = "00" Then
                message = "Le mois de référence est obligatoire pour une prestation Contrôle Laitier."
                UserMessage.MessageWarning(titreMessage, message)
                Return False
            End If

            ' B0 skips the date check, and the condition below also lets 07 through. For any other
            ' code, a period whose last day falls on or after DateCreation is rejected, while one
            ' ending the day before creation passes.
            If cde.MoisCL <> "B0" Then
                ' Le mois de référence doit etre strictment inferieur au mois de creation
                Dim dt As Date = cde.Annee.DonneDernierJourPeriode(cde.MoisCL)
                If cde.MoisCL <> "07" And dt >= cde.DateCreation Then
                    message = "Le mois de référence doit être strictment inférieur au mois de saisie."
                    UserMessage.MessageWarning(titreMessage2, message)
                    Return False
                End If
            End If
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
