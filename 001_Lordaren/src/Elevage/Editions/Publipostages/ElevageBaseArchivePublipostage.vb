' Abstract base for Elevage archive publipostages. It keeps the year given at construction and
' makes subclasses supply years, document type and organisation for IElevageCapaciteEdition. It
' reports every edition capability as False and saves only Elevage history views.
Option Strict On

Imports Lordaren.Elevage.Editions.GroupeDocuments
Imports Lordaren.Elevage.Data
Imports GallaTor.Data
Imports GallaTor.Extensions.ExceptionExtensions
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References
Imports GallaTor.SqlServer.Core
Imports GallaTor.UI.Core

Namespace Elevage.Editions.Publipostages

   Public MustInherit Class ElevageBaseArchivePublipostage(Of TEntity As DataEntity)
      Inherits BaseArchivePublipostage(Of TEntity)
      Implements IElevageCapaciteEdition

      ''' <summary>
      ''' Assigned only in the constructor, which rejects Nothing.
      ''' </summary>
      Private _Annee As Annee

      Protected Sub New(ByVal annee As Annee)
         If annee Is Nothing Then
            Throw New ArgumentNullException(NameOf(annee))
         End If

         _Annee = annee
      End Sub

      ''' <summary>
      ''' Shadows the base member; MustOverride makes each archive declare the years it serves.
      ''' </summary>
      Public MustOverride Shadows ReadOnly Property Annees As AnneeCollection Implements IElevageCapaciteEdition.Annees

      ''' <summary>
      ''' These use Shadows, not Overrides, so the constant False is seen only through references
      ''' typed as this class or a subclass. A reference typed as the base class reaches the base
      ''' members instead.
      ''' </summary>
      Public Shadows ReadOnly Property CanEditMasse As Boolean
         Get
            Return False
         End Get
      End Property

      Public Shadows ReadOnly Property CanEditPonctuelle As Boolean
         Get
            Return False
         End Get
      End Property

      Public Shadows ReadOnly Property CanEditRelance As Boolean
         Get
            Return False
         End Get
      End Property

      Public Shadows ReadOnly Property CanSuiviReponse As Boolean
         Get
            Return False
         End Get
      End Property

      Public MustOverride Shadows ReadOnly Property TypeDocument As TypeDocEdit Implements IElevageCapaciteEdition.TypeDocument

      Public MustOverride Shadows ReadOnly Property CodeOrganisme As String Implements IElevageCapaciteEdition.CodeOrganisme

      ''' <summary>
      ''' Only an EditHistoViewElevage is saved, through its SaveToDatabase. Any other view, or
      ''' Nothing, returns False and nothing is written.
      ''' </summary>
      Protected Overrides Function UpdateEditToDatabase(ByVal edit As IEditHistoView) As Boolean
         Dim eh = TryCast(edit, EditHistoViewElevage)
         If eh Is Nothing Then
            Return False
         End If

         Return eh.SaveToDatabase
      End Function

      Public ReadOnly Property Annee As Annee
         Get
            Return _Annee
         End Get
      End Property

      Public ReadOnly Property EdeEditionId As IdPublipostage
         Get
            ' Le Code du Modèle/Publipostage détermine l'identifiant de l'édition.
            ' On doit donc avoir un pointeur sur le Code Publipostage, tout en construisant un objet
            ' IdPublipostage.
            Return CType(CodeModele, IdPublipostage)
         End Get
      End Property

   End Class

End Namespace
