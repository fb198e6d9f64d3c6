' Publishes pig order forms (Commande) through the single-group mailing base, using a
' GrpPorcinBonCommandeChevillot built for the chosen year. Orders are added or removed one at a
' time. An order is accepted only when it carries a manufacturer code and also passes the base
' validity check.
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Editions.GroupeDocuments.DalteRio

Namespace Editions.Publipostages.DalteRio
Public NotInheritable Class PorcinBonCommandeChevillot
    Inherits ElevageFacturationBaseMonoGroupPublipostage(Of Commande)
    Implements GallaTor.Objets.Editions.IEditionPonctuelle(Of Commande)

    <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")> _
    Public Sub New()
        ' Chains to the year constructor with a fixed Annee of 1950.
        Me.New(New GallaTor.Objets.References.Annee(1950))
    End Sub

    Public Sub New(ByVal annee As GallaTor.Objets.References.Annee)
        MyBase.New(New GrpPorcinBonCommandeChevillot(annee))
    End Sub

    Protected Overrides Function LoadEntity(ByVal edit As GallaTor.Objets.Editions.IEditHisto) As Commande
        If (edit Is Nothing) Then Throw New ArgumentNullException("edit")
        ' A non-EditHistoFact entry makes CType throw. The order returned is the entry's
        ' LinkedCommande, not an invoice.
        Return CType(edit, EditHistoFact).LinkedCommande
    End Function

    Protected Overrides ReadOnly Property AllowChooseDocuments() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Sub AjouterElement(ByVal entity As Commande) Implements GallaTor.Objets.Editions.IEditionPonctuelle(Of Commande).AjouterElement
        InternalAjouterElement(entity)
    End Sub

    Protected Overrides Function CheckElementValidity(ByVal entity As Commande) As Boolean
        ' A null order throws. An order whose CodeFabricant is Nothing or "" is rejected with
        ' False before the base check runs.
        If (entity Is Nothing) Then Throw New ArgumentNullException("entity")
        If String.IsNullOrEmpty(entity.CodeFabricant) Then Return False
        Return MyBase.CheckElementValidity(entity)
    End Function

    Public Sub SupprimerElement(ByVal entity As Commande) Implements GallaTor.Objets.Editions.IEditionPonctuelle(Of Commande).SupprimerElement
        InternalSupprimerElement(entity)
    End Sub
End Class
End Namespace
