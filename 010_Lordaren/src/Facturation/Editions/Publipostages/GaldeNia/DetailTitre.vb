Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References
Imports Lordaren.Facturation.Editions.GroupeDocuments.GaldeNia
Imports Lordaren.Facturation.Editions.Publipostages
Imports Lordaren.Facturation.Objets

Namespace Facturation.Editions.Publipostages.GaldeNia

    ''' <summary>
    ''' Service copy of the invoices of the year that carry a title and have no copy yet, added
    ''' one at a time.
    ''' </summary>
    Public NotInheritable Class DetailTitre
        Inherits ElevageFacturationBaseMonoGroupPublipostage(Of Facture)
        Implements IEditionPonctuelle(Of Facture)

        <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")>
        Public Sub New()
            ' Chains to the year overload with a fixed year. Obsolete makes direct calls raise a
            ' compiler warning.
            Me.New(New Annee(1950))
        End Sub

        Public Sub New(annee As Annee)
            ' GrpDetailTitre supplies the single document and the DetailTitreGaldeNia model code.
            MyBase.New(New GrpDetailTitre(annee))
        End Sub

        Protected Overrides ReadOnly Property OpenExternalApplicationOnEachElement As Boolean
            Get
                ' True asks the base to open the external application for each element instead of
                ' once for the whole run.
                Return True
            End Get
        End Property

        Protected Overrides Function LoadEntity(edit As IEditHisto) As Facture
            If edit Is Nothing Then Throw New ArgumentNullException(NameOf(edit))
            ' Unlike the tiers-based publications, this one rebuilds its element from the
            ' LinkedFacture of the history entry.
            Return DirectCast(edit, EditHistoFact).LinkedFacture
        End Function

        Protected Overrides ReadOnly Property AllowChooseDocuments As Boolean
            Get
                Return True
            End Get
        End Property

        Public Sub AjouterElement(entity As Facture) Implements IEditionPonctuelle(Of Facture).AjouterElement
            InternalAjouterElement(entity)
        End Sub

        Protected Overrides Function CheckElementValidity(entity As Facture) As Boolean
            If entity Is Nothing Then Throw New ArgumentNullException(NameOf(entity))
            ' Both conditions are required. An entry that is not a real invoice, or an invoice
            ' without a title, returns False.
            If Not entity.EstFacture OrElse Not entity.HasTitre Then Return False
            ' The invoice year and Annee are compared in two-digit form. For example, an invoice
            ' of year 23 is rejected when Annee gives 24.
            If entity.Annee.Notation2Chiffres <> Annee.Notation2Chiffres Then Return False
            ' An invoice that already has a title-copy edition is refused, so this path does not
            ' add a second copy for it.
            If entity.HasEditionCopieTitre Then Return False
            ' The base checks run last, and only after every GaldeNia-specific filter has passed.
            Return MyBase.CheckElementValidity(entity)
        End Function

        Public Sub SupprimerElement(entity As Facture) Implements IEditionPonctuelle(Of Facture).SupprimerElement
            InternalSupprimerElement(entity)
        End Sub

    End Class

End Namespace
