' Order form that keeps its FORFAIT articles in step with nbDepassement. On each article update,
' it sums the NombreElement of group 1 articles from rank 2 onward. It then sets every FORFAIT
' article to 1 if that sum is nonzero and to 0 otherwise.
Imports Lordaren.Facturation.Objets
Namespace Objets.ModeleCommande.FenbeLor
Public NotInheritable Class BonControleMachineATraireFenbeLor
    Inherits ElevageFenbeLorBonCommande

#Region " Constructeur "

    Public Sub New(ByVal bon As BonCommande)
        MyBase.New(bon)
    End Sub

#End Region

    Protected Overrides Sub InternalMajArticleSpecifique(ByVal cde As Commande)
        If cde Is Nothing Then Throw New ArgumentNullException("cde")
        Dim nbDepassement As Decimal = 0D
        ' Rank 1 of group 1 and all other groups are left out of the sum. For example, ranks 2 and
        ' 3 with 1 and 2 elements give 3, so FORFAIT gets 1.
        For Each art As CdeArticle In cde.Articles
            If art.RangGroupe = 1 And art.RangArticle >= 2 Then
                nbDepassement = nbDepassement + art.NombreElement
            End If
        Next

        For Each art As CdeArticle In cde.Articles
            If art.HasTarifArticle AndAlso art.TarifArticle.CodeReference = "FORFAIT" Then
                ' Le dépassement ne doit etre calculer que sur les trayeuses individuellement. ( Et Pas sur les stalles )
                art.NombreElement = CType(If(nbDepassement = 0, 0, 1), Decimal)
                ' Totals are recomputed and the article update event is raised after each FORFAIT
                ' change, once per matching article.
                cde.RecalculTotaux()
                Me.OnRequireArticleMaj(New CdeArticleEventArgs(art))
            End If
        Next
    End Sub

    Protected Overrides Function LoadAvisPrelevement(ByVal fact As Facture) As System.Type
        Return GetType(Editions.Publipostages.FenbeLor.AvisPrelevementAutoControleMat)
    End Function

    Protected Overrides Function LoadRecu(ByVal fact As Facture) As System.Type
        Return GetType(Editions.Publipostages.FenbeLor.RecuControleMat)
    End Function
End Class
End Namespace
