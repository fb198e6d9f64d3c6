Imports GallaTor.Objets.References
Imports Lordaren.Facturation.Objets
Imports GallaTor.Objets.Editions
Imports Lordaren.Facturation.Editions.GroupeDocuments.Quarelia

Namespace Editions.Publipostages.Quarelia

    ''' <summary>
    ''' Receipt for pig-identification invoices, printed with the Grp_Recu_Porcins group.
    ''' </summary>
    Public NotInheritable Class RecuPorcins
        Inherits BaseRecu

        <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")> Public Sub New()
            Me.New(New Annee(1950))
        End Sub

        Public Sub New(ByVal annee As Annee)
            MyBase.New(New Grp_Recu_Porcins(annee))
        End Sub

#Region " REDEFINITION "
        ''' <summary>
        ''' Only the "IPGPO" category is accepted, before the base checks.
        ''' </summary>
        Protected Overrides Function CheckElementValidity(ByVal entity As Facture) As Boolean
            If entity Is Nothing Then Throw New ArgumentNullException("entity")
            If Not entity.Prestation.CodeCategorie = "IPGPO" Then Return False
            Return MyBase.CheckElementValidity(entity)
        End Function
#End Region

    End Class
End Namespace
