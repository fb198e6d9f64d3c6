' Abstract base for billing archive mailings. It keeps the required year and exposes the model
' code as an IdPublipostage. All its edition capability flags are fixed to False. Saving a history
' view works only for EditHistoViewFact instances.
Imports GallaTor.Objets
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports GallaTor.Objets.Editions

Namespace Editions.Publipostages
  Public MustInherit Class FacturationBaseArchivePublipostage(Of TEntity As DataEntity)
    Inherits BaseArchivePublipostage(Of TEntity)
    Implements IFacturationCapaciteEdition
    Private _Annee As Annee
    Public MustOverride ReadOnly Property Annees As AnneeCollection Implements IFacturationCapaciteEdition.Annees
    Public MustOverride ReadOnly Property CodeOrganisme As String Implements IFacturationCapaciteEdition.CodeOrganisme
    Public MustOverride ReadOnly Property TypeDocument As TypeDocEdit Implements IFacturationCapaciteEdition.TypeDocument
    Protected Sub New(ByVal annee As Annee)
      MyBase.New()
      If annee Is Nothing Then Throw New ArgumentNullException("annee")
      _Annee = annee
    End Sub
    ''' <summary>
    ''' The four capability properties below are constants: an archive mailing allows no mass,
    ''' single or reminder edition and no response tracking.
    ''' </summary>
    Public ReadOnly Property CanEditMasse As Boolean
      Get
        Return False
      End Get
    End Property
    Public ReadOnly Property CanEditPonctuelle As Boolean
      Get
        Return False
      End Get
    End Property
    Public ReadOnly Property CanEditRelance As Boolean
      Get
        Return False
      End Get
    End Property
    Public ReadOnly Property CanSuiviReponse As Boolean
      Get
        Return False
      End Get
    End Property
    ''' <summary>
    ''' A view of any other type is not saved and reports False; otherwise the result is whatever
    ''' SaveToDatabase returns.
    ''' </summary>
    Protected Overrides Function UpdateEditToDatabase(edit As IEditHistoView) As Boolean
      Dim modif As EditHistoViewFact = TryCast(edit, EditHistoViewFact)
      If modif Is Nothing Then Return False
      Return modif.SaveToDatabase()
    End Function
    Public ReadOnly Property Annee As Annee
      Get
        Return _Annee
      End Get
    End Property
    Public ReadOnly Property FacturationEditionId As IdPublipostage
      Get
        Return CType(CodeModele, IdPublipostage)
      End Get
    End Property
  End Class
End Namespace
