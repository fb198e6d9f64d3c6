Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References
Imports Lordaren.Facturation.Objets

Namespace Editions.Publipostages.Quarelia
    Public NotInheritable Class DetailTitre
        Inherits ElevageFacturationBaseMonoGroupPublipostage(Of Facture)
        Implements GallaTor.Objets.Editions.IEditionPonctuelle(Of Objets.Facture)

#Region " METHODES PUBLIQUES "
        <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")> Public Sub New()
            Me.New(New Annee(1950))
        End Sub

        Public Sub New(ByVal annee As Annee)
            MyBase.New(New GroupeDocuments.Quarelia.Grp_DetailTitre(annee))
        End Sub
#End Region

#Region " DECLARATIONS "
        Protected Overrides ReadOnly Property OpenExternalApplicationOnEachElement() As Boolean
            Get
                Return True
            End Get
        End Property
        Protected Overrides Function LoadEntity(ByVal edit As IEditHisto) As Facture
            If edit Is Nothing Then Throw New ArgumentNullException("edit")
            Return CType(edit, EditHistoFact).LinkedFacture
        End Function
        Protected Overrides ReadOnly Property AllowChooseDocuments() As Boolean
            Get
                Return True
            End Get
        End Property
#End Region

#Region " INTERFACE IEditHisto"
        Public Sub AjouterElement(ByVal entity As Facture) Implements IEditionPonctuelle(Of Facture).AjouterElement
            MyBase.InternalAjouterElement(entity)
        End Sub

        Protected Overrides Function CheckElementValidity(ByVal entity As Facture) As Boolean
            If entity Is Nothing Then Throw New ArgumentNullException("entity")
            If Not entity.EstFacture Then Return False
            If Not entity.HasTitre Then Return False
            If entity.Annee.Notation2Chiffres <> Me.Annee.Notation2Chiffres Then Return False
            If entity.HasEditionCopieTitre Then Return False
            Return MyBase.CheckElementValidity(entity)
        End Function

        Public Sub SupprimerElement(ByVal entity As Facture) Implements IEditionPonctuelle(Of Facture).SupprimerElement
            MyBase.InternalSupprimerElement(entity)
        End Sub

#End Region

    End Class
End Namespace
