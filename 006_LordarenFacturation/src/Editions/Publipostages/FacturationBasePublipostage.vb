' Abstract base for multi-group billing mailings. It keeps the required year and exposes the model
' code as an IdPublipostage. Edition capabilities are decided once in the constructor from the
' interfaces it checks and are sealed afterwards. Two search helpers set an hourglass cursor and a
' status message, query the histories, and pass the result (or Nothing) to the base class's result
' handlers before resetting the cursor and status.
Imports GallaTor.Objets
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports GallaTor.Objets.Editions

Imports GallaTor.UI.Core

Namespace Editions.Publipostages
  Public MustInherit Class FacturationBasePublipostage(Of TEntity As DataEntity)
    Inherits BaseOfficeInteropPublipostage(Of TEntity)
    Implements IFacturationCapaciteEdition

    Private ReadOnly _CanEditMasse As Boolean
    Private ReadOnly _CanEditPonctuelle As Boolean
    Private ReadOnly _CanEditRelance As Boolean
    Private ReadOnly _CanSuiviReponse As Boolean
    Public MustOverride ReadOnly Property Annees As AnneeCollection Implements IFacturationCapaciteEdition.Annees
    Public MustOverride ReadOnly Property TypeDocument As TypeDocEdit Implements IFacturationCapaciteEdition.TypeDocument
    Public MustOverride ReadOnly Property CodeOrganisme As String Implements IFacturationCapaciteEdition.CodeOrganisme
    Private _Annee As Annee
    ''' <summary>
    ''' A null year throws ArgumentNullException. The two extra types let a subclass name two more
    ''' interfaces, either of which enables mass edition.
    ''' </summary>
    Protected Sub New(ByVal annee As Annee, ByVal editMasseInterface1 As Type, editMasseInterface2 As Type)
      MyBase.New()
      If annee Is Nothing Then Throw New ArgumentNullException("annee")
      _Annee = annee
      _CanEditMasse = CheckInterface(GetType(IEditionMasse)) Or CheckInterface(editMasseInterface1) Or CheckInterface(editMasseInterface2)
      ' Unlike the mono-group base, this check passes no second argument to CheckInterface.
      _CanEditPonctuelle = CheckInterface(GetType(IEditionPonctuelle(Of TEntity)))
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
    ''' <summary>
    ''' Same cast of the model code to IdPublipostage as the other billing bases, under this name.
    ''' </summary>
    Public ReadOnly Property EdeEditionId As IdPublipostage
      Get
        Return CType(CodeModele, IdPublipostage)
      End Get
    End Property

    ''' <summary>
    ''' Looks up histories still awaiting an answer as of now; a null or empty result is sent to the
    ''' handler as Nothing.
    ''' </summary>
    Protected Sub InternalFacturationRechercheNonReponse(dept As Departement)
      ParentCursorSetHourglass()
      ParentStatusSetInfo(FormIcons.Loupe, "Recherche des éditions sans réponse ...")
      Dim historique As EditHistoViewFactCollection = EditHistoViewFactCollection.LoadAttenteReponse(DateTime.Now, CodeModele, Annee, dept)
      If historique Is Nothing OrElse historique.Count = 0 Then
        InternalRechercheNonReponseResult(Nothing)
      Else
        InternalRechercheNonReponseResult(historique)
      End If
      ParentCursorSetDefaut()
      ParentResetAllStatusInfo()
    End Sub
    Protected Sub InternalFacturationRechercheRelance(maxRecords As Integer, nbJoursDernierEnvoi As Integer)
      ParentCursorSetHourglass()
      ParentStatusSetInfo(FormIcons.Loupe, "Recherche des factures à relancer ...")
      ' The day count comes first and the record limit last, the reverse of this method's
      ' parameters; the four True flags are passed unchanged.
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
