' Receipt mailing for one year built on a Grp_Recu_Bovin group that accepts invoices in either of
' two service categories, "BOVIN" or "IPGBO".
Imports GallaTor.Objets.References
Imports Lordaren.Facturation.Objets
Imports GallaTor.Objets.Editions
Imports Lordaren.Facturation.Editions.GroupeDocuments.Quarelia

Namespace Editions.Publipostages.Quarelia

    Public NotInheritable Class RecuBovin
        Inherits BaseRecu

        <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")> Public Sub New()
            Me.New(New Annee(1950))
        End Sub

        Public Sub New(ByVal annee As Annee)
            MyBase.New(New Grp_Recu_Bovin(annee))
        End Sub

#Region " REDEFINITION "
        Protected Overrides Function CheckElementValidity(ByVal entity As Facture) As Boolean
            If entity Is Nothing Then Throw New ArgumentNullException("entity")
            ' Returns False only when the code matches neither: for "IPGBO" the first Not is True
            ' and the second is False, so And yields False and the invoice goes on to the base
            ' check.
            If Not entity.Prestation.CodeCategorie = "BOVIN" And _
            Not entity.Prestation.CodeCategorie = "IPGBO" Then Return False
            Return MyBase.CheckElementValidity(entity)
        End Function
#End Region

    End Class
End Namespace
