' Order form for ControleLaitier orders. When articles are updated, it fills a missing SecteurCL
' from the cheptel's active UniteLaitiere, recomputes totals and requests a global update.
' Validation then requires SecteurCL, a MoisCL other than 00 and, except for codes B0 and 07, a
' reference period ending before DateCreation.
Imports Lordaren.Elevage.Objets.Belterex

Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Objets.ModeleCommande
Imports GallaTor.Extensions
Imports GallaTor.UI.Core

Namespace Objets.ModeleCommande.FenbeLor
Public NotInheritable Class BonControleLaitierFenbeLor
    Inherits ElevageFenbeLorBonCommande

#Region " Constructeur "

    Public Sub New(ByVal bon As BonCommande)
        MyBase.New(bon)
    End Sub

#End Region

    Protected Overrides Sub InternalMajArticleSpecifique(ByVal cde As Commande)
        If cde Is Nothing Then Throw New ArgumentNullException("cde")
        Dim ch As Cheptel = TryCast(cde.Tiers, Cheptel)
        ' Only an empty SecteurCL is filled, and only when Tiers is a Cheptel with an active
        ' UniteLaitiere; an existing sector is kept.
        If String.IsNullOrEmpty(cde.SecteurCL) = True AndAlso ch IsNot Nothing AndAlso ch.UniteLaitiereActive IsNot Nothing Then
            cde.SecteurCL = ch.UniteLaitiereActive.NumSecteur
        End If

        ' Totals are recomputed and the global update is requested on every call, even when
        ' SecteurCL was left unchanged.
        cde.RecalculTotaux()
        Me.OnRequireGlobalMaj(EventArgs.Empty)
    End Sub

    Public Overrides Function ValidateCommande(ByVal cde As Commande) As Boolean
        If cde Is Nothing Then Throw New ArgumentNullException("cde")
        Dim titreMessage As String = "Commande - Saisie incomplète [ID: {0}]".ToFormatInvariant(cde.IdCommande)
        Dim titreMessage2 As String = "Commande - Saisie non valide [ID: {0}]".ToFormatInvariant(cde.IdCommande)
        Dim message As String

        ' These checks run whatever the Annee. They run in order and stop at the first failure
        ' with a warning and False.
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

        ' B0 skips the date check altogether, and the condition below also lets 07 through
        ' whatever DateCreation is.
        If cde.MoisCL <> "B0" Then
            ' Le mois de référence doit etre strictment inferieur au mois de creation
            Dim dt As Date = cde.Annee.DonneDernierJourPeriode(cde.MoisCL)
            ' An order created on or before the last day of its reference period is rejected, e.g.
            ' one created on the 10th cannot reference the current month.
            If cde.MoisCL <> "07" And dt >= cde.DateCreation Then
                message = "Le mois de référence doit être strictment inférieur au mois de saisie."
                UserMessage.MessageWarning(titreMessage2, message)
                Return False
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
