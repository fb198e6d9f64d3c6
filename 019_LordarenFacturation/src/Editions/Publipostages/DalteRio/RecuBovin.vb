' Receipt mailing for bovine invoices, built on BaseRecu with a GrpRecu_Bovin for the chosen year.
Imports Lordaren.Facturation.Editions.GroupeDocuments.DalteRio

Namespace Editions.Publipostages.DalteRio
Public NotInheritable Class RecuBovin
    Inherits BaseRecu

    <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")> _
    Public Sub New()
        Me.New(New GallaTor.Objets.References.Annee(1950))
    End Sub

    Public Sub New(ByVal annee As GallaTor.Objets.References.Annee)
        MyBase.New(New GrpRecu_Bovin(annee))
    End Sub

    Protected Overrides Function CheckElementValidity(ByVal entity As Objets.Facture) As Boolean
        If (entity Is Nothing) Then Throw New ArgumentNullException("entity")
        ' Only invoices whose prestation category code is exactly "BOVIN" go on to the base check;
        ' any other code returns False.
        If (entity.Prestation.CodeCategorie <> "BOVIN") Then Return False
        Return MyBase.CheckElementValidity(entity)
    End Function
End Class
End Namespace
