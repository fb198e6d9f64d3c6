Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References
Imports Lordaren.Facturation.Editions.GroupeDocuments.Quarelia
Imports Lordaren.Facturation.Objets

Namespace Editions.Publipostages.Quarelia
    Public NotInheritable Class PorcinBonCommandeChevillot
        Inherits ElevageFacturationBaseMonoGroupPublipostage(Of Objets.Commande)
        Implements IEditionPonctuelle(Of Facturation.Objets.Commande)

#Region " METHODES PUBLIQUES "
        <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")> Public Sub New()
            Me.New(New Annee(1950))
        End Sub

        Public Sub New(ByVal annee As Annee)
            MyBase.New(New Grp_PorcinBonCommandeChevillot(annee))
        End Sub
#End Region

#Region " DECLARATIONS "
        Protected Overrides Function LoadEntity(ByVal edit As IEditHisto) As Objets.Commande
            If edit Is Nothing Then Throw New ArgumentNullException("edit")
            Return CType(edit, EditHistoFact).LinkedCommande
        End Function

        Protected Overrides ReadOnly Property AllowChooseDocuments() As Boolean
            Get
                Return True
            End Get
        End Property
#End Region

#Region " INTERFACE IEditHisto"
        Public Sub AjouterElement(ByVal entity As Facturation.Objets.Commande) Implements IEditionPonctuelle(Of Facturation.Objets.Commande).AjouterElement
            MyBase.InternalAjouterElement(entity)
        End Sub

        Protected Overrides Function CheckElementValidity(ByVal entity As Facturation.Objets.Commande) As Boolean
            If entity Is Nothing Then Throw New ArgumentNullException("entity")
            If String.IsNullOrEmpty(entity.CodeFabricant) Then Return False
            Return MyBase.CheckElementValidity(entity)
        End Function

        Public Sub SupprimerElement(ByVal entity As Facturation.Objets.Commande) Implements IEditionPonctuelle(Of Facturation.Objets.Commande).SupprimerElement
            MyBase.InternalSupprimerElement(entity)
        End Sub

#End Region

    End Class
End Namespace
