' Builds a one-year, single-group mailing of orders (Commande) on a
' Grp_SangliersBonCommandeChevillot group. Its code matches PorcinBonCommandeChevillot except for
' the group. Orders enter and leave through the IEditionPonctuelle methods, which forward to the
' base class. CheckElementValidity keeps only orders that carry a CodeFabricant, and LoadEntity
' maps an EditHistoFact back to its linked order.
Option Explicit On
Option Infer Off
Option Strict On

Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References
Imports Lordaren.Facturation.Editions.GroupeDocuments.FenbeLor
Imports Lordaren.Facturation.Objets
Imports GallaTor.Objets.GroupeDocuments

Namespace Editions.Publipostages.FenbeLor

    Public NotInheritable Class SangliersBonCommandeChevillot
        Inherits ElevageFacturationBaseMonoGroupPublipostage(Of Commande)
        Implements IEditionPonctuelle(Of Commande)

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
            MyBase.New(New Grp_SangliersBonCommandeChevillot(annee))
        End Sub
#End Region

#Region " Gestion de la commande liée "
        Protected Overloads Overrides Function LoadEntity(edit As IEditHisto) As Commande
            If edit Is Nothing Then Throw New ArgumentNullException("edit")
            ' Reads LinkedCommande rather than LinkedFacture; DirectCast throws
            ' InvalidCastException when the record is not an EditHistoFact.
            Return DirectCast(edit, EditHistoFact).LinkedCommande
        End Function
#End Region

        Protected Overrides ReadOnly Property AllowChooseDocuments As Boolean
            Get
                Return True
            End Get
        End Property

#Region " Règles de gestion "
        Public Overloads Sub AjouterElement(entity As Commande) Implements IEditionPonctuelle(Of Commande).AjouterElement
            MyBase.InternalAjouterElement(entity)
        End Sub
        Protected Overrides Function CheckElementValidity(entity As Commande) As Boolean
            ' A null order raises ArgumentNullException before CodeFabricant is read.
            If entity Is Nothing Then Throw New ArgumentNullException("entity")

            ' An order whose CodeFabricant is Nothing or empty is rejected without reaching the
            ' base check.
            If String.IsNullOrEmpty(entity.CodeFabricant) Then Return False

            Return MyBase.CheckElementValidity(entity)
        End Function
        Public Overloads Sub SupprimerElement(entity As Commande) Implements IEditionPonctuelle(Of Commande).SupprimerElement
            MyBase.InternalSupprimerElement(entity)
        End Sub
#End Region

    End Class

End Namespace
