' Abstract base for billing mailings driven by a single document group. Years, organisation code
' and document type are read live from that group, while its year is copied once at construction.
' Edition capabilities are checked once in the constructor through CheckInterface and cannot be
' overridden afterwards. Two search helpers frame a history query with an hourglass cursor and a
' status message. Each hands the result to the base class's result handler.
Imports GallaTor.Objets
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports GallaTor.Objets.Editions

Imports GallaTor.UI.Core

Namespace Editions.Publipostages
  Public MustInherit Class FacturationBaseMonoGroupPublipostage(Of TEntity As DataEntity)
    Inherits BaseOfficeInteropMonoGroupPublipostage(Of TEntity)
    Implements IFacturationCapaciteEdition

    ''' <summary>
    ''' The group is kept for delegation, and the same instance is passed to the base constructor.
    ''' </summary>
    Private ReadOnly _UniqueGroup As GroupeDocuments.FacturationBaseGroupeDocument(Of TEntity)
    Private ReadOnly _CanEditMasse As Boolean
    Private ReadOnly _CanEditPonctuelle As Boolean
    Private ReadOnly _CanEditRelance As Boolean
    Private ReadOnly _CanSuiviReponse As Boolean
    Public ReadOnly Property Annees As AnneeCollection Implements IFacturationCapaciteEdition.Annees
      Get
        Return _UniqueGroup.Annees
      End Get
    End Property
    Public ReadOnly Property CodeOrganisme As String Implements IFacturationCapaciteEdition.CodeOrganisme
      Get
        Return _UniqueGroup.CodeOrganisme
      End Get
    End Property
    Public ReadOnly Property TypeDocument As TypeDocEdit Implements IFacturationCapaciteEdition.TypeDocument
      Get
        Return _UniqueGroup.TypeDocument
      End Get
    End Property
    Private _Annee As Annee
    ''' <summary>
    ''' A null group throws ArgumentNullException. editMasseInterface adds one extra interface that
    ''' also enables mass edition.
    ''' </summary>
    Protected Sub New(ByVal uniqueGroup As GroupeDocuments.FacturationBaseGroupeDocument(Of TEntity),
                      ByVal editMasseInterface As Type)
      MyBase.New(uniqueGroup)
      If uniqueGroup Is Nothing Then Throw New ArgumentNullException("uniqueGroup")
      _UniqueGroup = uniqueGroup
      _Annee = uniqueGroup.Annee
      ' Or is not short-circuiting, so both CheckInterface calls always run. The single-edition
      ' check alone passes the extra True argument.
      _CanEditMasse = CheckInterface(GetType(IEditionMasse)) Or CheckInterface(editMasseInterface)
      _CanEditPonctuelle = CheckInterface(GetType(IEditionPonctuelle(Of TEntity)), True)
      _CanEditRelance = CheckInterface(GetType(IEditionRelance))
      _CanSuiviReponse = CheckInterface(GetType(ISuiviReponse))
    End Sub
    Public NotOverridable Overrides ReadOnly Property CanEditMasse As Boolean
      Get
        Return _CanEditMasse
      End Get
    End Property
    Public NotOverridable Overrides ReadOnly Property CanEditPonctuelle As Boolean
      Get
        Return _CanEditPonctuelle
      End Get
    End Property
    Public NotOverridable Overrides ReadOnly Property CanEditRelance As Boolean
      Get
        Return _CanEditRelance
      End Get
    End Property
    Public NotOverridable Overrides ReadOnly Property CanSuiviReponse As Boolean
      Get
        Return _CanSuiviReponse
      End Get
    End Property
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

    ''' <summary>
    ''' Searches for histories still awaiting an answer as of now, for this model code, year and the
    ''' given department.
    ''' </summary>
    Protected Sub InternalFacturationRechercheNonReponse(dept As Departement)
      ParentCursorSetHourglass()
      ParentStatusSetInfo(FormIcons.Loupe, "Recherche des éditions sans réponse ...")
      Dim historique As EditHistoViewFactCollection = EditHistoViewFactCollection.LoadAttenteReponse(DateTime.Now, CodeModele, Annee, dept)
      ' A null or empty result is passed to the handler as Nothing, so the handler never receives
      ' an empty collection.
      If historique Is Nothing OrElse historique.Count = 0 Then
        InternalRechercheNonReponseResult(Nothing)
      Else
        InternalRechercheNonReponseResult(historique)
      End If
      ParentCursorSetDefaut()
      ParentResetAllStatusInfo()
    End Sub
    ''' <summary>
    ''' Searches for invoices to remind. The call passes the day count first and the record limit
    ''' last, the reverse of this method's parameter order. Nothing reaches the handler when there
    ''' is no data.
    ''' </summary>
    Protected Sub InternalFacturationRechercheRelance(maxRecords As Integer, nbJoursDernierEnvoi As Integer)
      ParentCursorSetHourglass()
      ParentStatusSetInfo(FormIcons.Loupe, "Recherche des factures à relancer ...")
      Dim datas As EditHistoFactCollection = EditHistoFactCollection.LoadFactureARelancer(nbJoursDernierEnvoi, CodeModele, Annee, True, True, True, True, maxRecords)
      If datas Is Nothing OrElse datas.Count = 0 Then
        InternalRechercheRelanceResult(Nothing)
      Else
        InternalRechercheRelanceResult(datas)
      End If
      ParentCursorSetDefaut()
      ParentResetAllStatusInfo()
    End Sub
  End Class
End Namespace
