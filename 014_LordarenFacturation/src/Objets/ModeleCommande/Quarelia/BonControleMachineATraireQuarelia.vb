' Order model whose article update sets each FORFAIT article to 1 when group 1, from article rank
' 2 on, holds any quantity and to 0 otherwise, then recomputes totals and raises an article
' update. Edition hooks return AvisPrelevementAutoControleMat and RecuControleMat.
Option Explicit On
Option Strict On
Option Infer Off

Imports Lordaren.Facturation.Objets

Namespace Objets.ModeleCommande.Quarelia
    Public NotInheritable Class BonControleMachineATraireQuarelia
        Inherits ElevageQuareliaBonCommande


        Public Sub New(ByVal bon As BonCommande)
            MyBase.New(bon)
        End Sub

        Protected Overrides Sub InternalMajArticleSpecifique(ByVal cde As Commande)
            If cde Is Nothing Then Throw New ArgumentNullException("cde")

            Dim nbMatPilulier As Decimal = 0
            ' A model whose UniqueId is CMAT_2009_REGUL leaves its articles as entered.
            If Me.UniqueId <> "CMAT_2009_REGUL" Then
                For Each xArt As CdeArticle In cde.Articles
                    ' Rank 1 of group 1 is left out of the count: quantities 1, 2 and 0 at ranks 1
                    ' to 3 sum to 2, so FORFAIT becomes 1.
                    If xArt.RangGroupe = 1 And xArt.RangArticle >= 2 Then
                        nbMatPilulier += xArt.NombreElement
                    End If
                Next

                For Each xArt As CdeArticle In cde.Articles
                    If xArt.TarifArticle.CodeReference = "FORFAIT" Then
                        xArt.NombreElement = If(nbMatPilulier = 0, 0, 1)
                        cde.RecalculTotaux()
                        Me.OnRequireArticleMaj(New CdeArticleEventArgs(xArt))
                    End If
                Next
            End If
        End Sub

#Region " Editions "

        Protected Overrides Function LoadAvisPrelevement(ByVal fact As Facture) As System.Type
            Return GetType(Editions.Publipostages.Quarelia.AvisPrelevementAutoControleMat)
        End Function

        Protected Overrides Function LoadRecu(ByVal fact As Facture) As System.Type
            Return GetType(Editions.Publipostages.Quarelia.RecuControleMat)
        End Function

#End Region

    End Class
End Namespace
