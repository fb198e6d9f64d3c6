Imports GallaTor.Objets.References
Imports Lordaren.Facturation.Editions.GroupeDocuments.FenbeLor
Imports Lordaren.Facturation.Objets

Namespace Editions.Publipostages.FenbeLor

    ''' <summary>
    ''' Publipostage des avis de prélèvement automatique sur les prestations bovines.
    ''' </summary>
    Public NotInheritable Class AvisPrelevementAutoBovin
        Inherits BaseAvisPrelevementAuto


    ''' <summary>
    ''' Chains to the year-based constructor with year 1950. Direct calls are flagged as obsolete.
    ''' </summary>
    <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")>
    Public Sub New()
        Me.New(New Annee(1950))
    End Sub

    Public Sub New(annee As Annee)
            MyBase.New(New Grp_AvisPrelevementAuto_Bovin(annee))

        End Sub

    Protected Overloads Overrides Function CheckElementValidity(entity As Facture) As Boolean
        If entity Is Nothing Then Throw New ArgumentNullException("entity")

        ' An invoice is rejected when either condition holds, so only a bovine invoice with an
        ' empty TypeSpecial passes. OrElse short-circuits, so the second side may not be evaluated.
        If entity.Prestation.CodeCategorie <> "IPGBO" _
        OrElse Not String.IsNullOrEmpty(entity.Prestation.TypeSpecial) Then
                Return False
            End If

            Return MyBase.CheckElementValidity(entity)
        End Function

    End Class

End Namespace
