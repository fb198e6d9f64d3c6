' Runs the mail merge of automatic-debit notices for dairy control. It hands
' Grp_AvisPrelevementAuto_ControleLaitier to BaseAvisPrelevementAuto and filters Facture entries
' by prestation category ahead of the base validity check.
Imports GallaTor.Objets.References
Imports Lordaren.Facturation.Editions.GroupeDocuments.FenbeLor
Imports Lordaren.Facturation.Objets

Namespace Editions.Publipostages.FenbeLor

    ''' <summary>
    ''' Publipostage des avis de prélèvement automatique sur le contrôle laitier.
    ''' </summary>
    Public NotInheritable Class AvisPrelevementAutoControleLaitier
        Inherits BaseAvisPrelevementAuto


    <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")>
    Public Sub New()
        Me.New(New Annee(1950))
    End Sub

    Public Sub New(annee As Annee)
            MyBase.New(New Grp_AvisPrelevementAuto_ControleLaitier(annee))

        End Sub

    Protected Overloads Overrides Function CheckElementValidity(entity As Facture) As Boolean
        If entity Is Nothing Then Throw New ArgumentNullException("entity")

        ' Only "CLAIT" reaches the base; for example a Facture of category "CCOVI" returns False
        ' here. A null Prestation throws.
        If entity.Prestation.CodeCategorie <> "CLAIT" Then
                Return False
            End If

            Return MyBase.CheckElementValidity(entity)
        End Function

    End Class

End Namespace
