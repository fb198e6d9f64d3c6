' Builds year-bound receipts on a Grp_Recu_ControleMat group and limits BaseRecu to invoices whose
' service category code is "CMAT".
Imports GallaTor.Objets.References
Imports Lordaren.Facturation.Objets
Imports GallaTor.Objets.Editions
Imports Lordaren.Facturation.Editions.GroupeDocuments.Quarelia

Namespace Editions.Publipostages.Quarelia

    Public NotInheritable Class RecuControleMat
        Inherits BaseRecu

        <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")> Public Sub New()
            Me.New(New Annee(1950))
        End Sub

        ''' <summary>
        ''' This is the public entry point: the year chooses which Grp_Recu_ControleMat the base
        ''' class works with.
        ''' </summary>
        Public Sub New(ByVal annee As Annee)
            MyBase.New(New Grp_Recu_ControleMat(annee))
        End Sub

#Region " REDEFINITION "
        Protected Overrides Function CheckElementValidity(ByVal entity As Facture) As Boolean
            If entity Is Nothing Then Throw New ArgumentNullException("entity")
            ' Any other code returns False without consulting the base class.
            If Not entity.Prestation.CodeCategorie = "CMAT" Then Return False
            Return MyBase.CheckElementValidity(entity)
        End Function
#End Region

    End Class
End Namespace
