' Runs the mail merge of automatic-debit notices for A.D.N analyses. It gives
' Grp_AvisPrelevementAuto_AnalysesAdn to BaseAvisPrelevementAuto and restricts the accepted
' Facture entries to one prestation category.
Imports GallaTor.Objets.References
Imports Lordaren.Facturation.Editions.GroupeDocuments.FenbeLor
Imports Lordaren.Facturation.Objets

Namespace Editions.Publipostages.FenbeLor

    ''' <summary>
    ''' Publipostage des avis de prélèvement automatique sur les analyses A.D.N.
    ''' </summary>
    Public NotInheritable Class AvisPrelevementAutoAnalysesAdn
        Inherits BaseAvisPrelevementAuto


    <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")>
    Public Sub New()
        Me.New(New Annee(1950))
    End Sub

    Public Sub New(annee As Annee)
            MyBase.New(New Grp_AvisPrelevementAuto_AnalysesAdn(annee))

        End Sub

    Protected Overloads Overrides Function CheckElementValidity(entity As Facture) As Boolean
        If entity Is Nothing Then Throw New ArgumentNullException("entity")

        ' A Facture whose category is, for example, "ANFOU" returns False here. Only "ECBOV" goes
        ' on to the base check.
        If entity.Prestation.CodeCategorie <> "ECBOV" Then
                Return False
            End If

            Return MyBase.CheckElementValidity(entity)
        End Function

    End Class

End Namespace
