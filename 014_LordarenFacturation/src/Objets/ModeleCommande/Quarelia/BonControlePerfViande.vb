' Order model whose article update ties the COTIS article to group 3: it counts 1 when the summed
' quantities of ranks 1 to 3 and 5 are non-zero, and 0 otherwise, recomputing totals and raising
' an article update each time. Edition hooks return AvisPrelevementAutoControlePerfViande and
' RecuControlePerfViande.
Option Explicit On
Option Strict On
Option Infer Off

Imports Lordaren.Facturation.Objets

Namespace Objets.ModeleCommande.Quarelia
    Public NotInheritable Class BonControlePerfViande
        Inherits ElevageQuareliaBonCommande


        Public Sub New(ByVal bon As BonCommande)
            MyBase.New(bon)
        End Sub

        Protected Overrides Sub InternalMajArticleSpecifique(ByVal cde As Commande)
            If cde Is Nothing Then Throw New ArgumentNullException("cde")

            Dim nbElevages As Decimal = 0
            ' The model with UniqueId CPV_2012_MAN skips this, so its COTIS quantity stays as
            ' entered.
            If Me.UniqueId <> "CPV_2012_MAN" Then
                For Each xArt As CdeArticle In cde.Articles
                    ' Rank 4 and ranks above 5 are not counted: quantities 0, 0, 0, 2, 0 at ranks
                    ' 1 to 5 sum to 0, so COTIS is set to 0.
                    If xArt.RangGroupe = 3 And (xArt.RangArticle <= 3 Or xArt.RangArticle = 5) Then
                        nbElevages += xArt.NombreElement
                    End If
                Next

                For Each xArt As CdeArticle In cde.Articles
                    If xArt.TarifArticle.CodeReference = "COTIS" Then
                        xArt.NombreElement = If(nbElevages = 0, 0, 1)
                        cde.RecalculTotaux()
                        Me.OnRequireArticleMaj(New CdeArticleEventArgs(xArt))
                    End If
                Next
            End If
        End Sub

#Region " Editions "

        Protected Overrides Function LoadAvisPrelevement(ByVal fact As Facture) As System.Type
            Return GetType(Editions.Publipostages.Quarelia.AvisPrelevementAutoControlePerfViande)
        End Function

        Protected Overrides Function LoadRecu(ByVal fact As Facture) As System.Type
            Return GetType(Editions.Publipostages.Quarelia.RecuControlePerfViande)
        End Function

#End Region

    End Class
End Namespace
