' Builds a one-year, single-group mailing of invoices (Facture) on a Grp_DetailTitre group.
' Invoices are added and removed one at a time through the IEditionPonctuelle methods, which
' forward to the base class. CheckElementValidity decides which invoices qualify. LoadEntity maps
' a stored EditHistoFact record back to its linked invoice.
Option Explicit On
Option Infer Off
Option Strict On

Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References
Imports Lordaren.Facturation.Editions.GroupeDocuments.FenbeLor
Imports Lordaren.Facturation.Objets
Imports GallaTor.Objets.GroupeDocuments

Namespace Editions.Publipostages.FenbeLor

    Public NotInheritable Class DetailTitre
        Inherits ElevageFacturationBaseMonoGroupPublipostage(Of Facture)
        Implements IEditionPonctuelle(Of Facture)

#Region " Surcharges "
        ''' <summary> Constructeur par défaut </summary>
        <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")>
        Public Sub New()
            ' Chains to the main constructor with a fixed Annee(1950); the Obsolete attribute
            ' makes any direct call raise a compiler warning.
            Me.New(New Annee(1950))
        End Sub
#End Region
#Region " Constructeur "
        ''' <summary> Constructeur </summary>
        ''' <param name="annee">Année du document</param>
        Public Sub New(annee As Annee)
            MyBase.New(New Grp_DetailTitre(annee))
        End Sub
        Protected Overrides ReadOnly Property OpenExternalApplicationOnEachElement As Boolean
            Get
                Return True
            End Get
        End Property
#End Region

#Region " Gestion de la facture liée "
        Protected Overloads Overrides Function LoadEntity(edit As IEditHisto) As Facture
            If edit Is Nothing Then Throw New ArgumentNullException("edit")
            ' DirectCast throws InvalidCastException when the record is not an EditHistoFact, so
            ' only invoice-history records can be mapped here.
            Return DirectCast(edit, EditHistoFact).LinkedFacture
        End Function
#End Region

        Protected Overrides ReadOnly Property AllowChooseDocuments As Boolean
            Get
                Return True
            End Get
        End Property

#Region " Règles de gestion "
        Public Overloads Sub AjouterElement(entity As Facture) Implements IEditionPonctuelle(Of Facture).AjouterElement
            MyBase.InternalAjouterElement(entity)
        End Sub
        Protected Overrides Function CheckElementValidity(entity As Facture) As Boolean
            ' A null invoice raises ArgumentNullException before any property is read. The checks
            ' below return False at the first failure, so the base check runs only for an invoice
            ' that has EstFacture and HasTitre set, matches this edition's year, and still has
            ' HasEditionCopieTitre False.
            If entity Is Nothing Then
                Throw New ArgumentNullException("entity")
            End If
            If Not entity.EstFacture Then Return False
            If Not entity.HasTitre Then Return False
            ' Years are compared on the Notation2Chiffres value of each Annee, not on the Annee
            ' objects themselves.
            If entity.Annee.Notation2Chiffres <> Me.Annee.Notation2Chiffres Then Return False
            If entity.HasEditionCopieTitre Then Return False

            Return MyBase.CheckElementValidity(entity)
        End Function
        Public Overloads Sub SupprimerElement(entity As Facture) Implements IEditionPonctuelle(Of Facture).SupprimerElement
            MyBase.InternalSupprimerElement(entity)
        End Sub
#End Region

    End Class

End Namespace
