' Abstract Elevage publipostage built around exactly one document group. Year, years, document
' type and organisation code come from that group. The four capability flags are computed once in
' the constructor from CheckInterface results. Two protected searches, for editions awaiting an
' answer and for editions to remind, wrap a database load in hourglass and status messages. They
' pass the result to the base, or Nothing when it is empty.
Option Strict On

Imports Lordaren.Elevage.Editions.GroupeDocuments
Imports Lordaren.Elevage.Data
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References
Imports GallaTor.UI.Core

Namespace Elevage.Editions.Publipostages

   Public MustInherit Class ElevageBaseMonoGroupPublipostage(Of TEntity As DataEntity)
      Inherits BaseOfficeInteropMonoGroupPublipostage(Of TEntity)
      Implements IElevageCapaciteEdition

      ''' <summary>
      ''' Set once in the constructor; Annees, TypeDocument and CodeOrganisme read through it on
      ''' every call.
      ''' </summary>
      Private ReadOnly _UniqueGroup As ElevageBaseGroupeDocument(Of TEntity)

      Private ReadOnly _CanEditMasse As Boolean
      Private ReadOnly _CanEditPonctuelle As Boolean
      Private ReadOnly _CanEditRelance As Boolean
      Private ReadOnly _CanSuiviReponse As Boolean

      Private _Annee As Annee

      Protected Sub New(ByVal uniqueGroup As ElevageBaseGroupeDocument(Of TEntity))
         ' The base call must come first, so the base receives the group before the null check
         ' below runs.
         MyBase.New(uniqueGroup)

         If uniqueGroup Is Nothing Then
            Throw New ArgumentNullException(NameOf(uniqueGroup))
         End If

         _UniqueGroup = uniqueGroup

         ' The year is copied once here, while the other group properties are read live.
         _Annee = uniqueGroup.Annee

         ' Mass editing counts as available when either mass interface is found, and Or runs both
         ' checks. The ponctuelle check uses IEditionPonctuelle closed over this class's TEntity.
         _CanEditMasse = MyBase.CheckInterface(GetType(IEditionMasse)) Or
                               MyBase.CheckInterface(GetType(IEditionMasseElevage))

         _CanEditPonctuelle = MyBase.CheckInterface(GetType(IEditionPonctuelle(Of TEntity)))
         _CanEditRelance = MyBase.CheckInterface(GetType(IEditionRelance))
         _CanSuiviReponse = MyBase.CheckInterface(GetType(ISuiviReponse))
      End Sub

      Public Shadows ReadOnly Property Annees As AnneeCollection Implements IElevageCapaciteEdition.Annees
         Get
            Return _UniqueGroup.Annees
         End Get
      End Property

      Public Shadows ReadOnly Property TypeDocument As TypeDocEdit Implements IElevageCapaciteEdition.TypeDocument
         Get
            Return _UniqueGroup.TypeDocument
         End Get
      End Property

      Public Shadows ReadOnly Property CodeOrganisme As String Implements IElevageCapaciteEdition.CodeOrganisme
         Get
            Return _UniqueGroup.CodeOrganisme
         End Get
      End Property

      ''' <summary>
      ''' NotOverridable, so subclasses cannot change these flags; they stay as the constructor
      ''' computed them.
      ''' </summary>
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

      ''' <summary>
      ''' Saves only EditHistoViewElevage views; anything else returns False and is not written.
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

      ''' <summary>
      ''' Loads this model's histories for the year and department that are awaiting an answer as of
      ''' now. Nothing and an empty collection both reach InternalRechercheNonReponseResult as
      ''' Nothing, so the base sees a single no-result value. The cursor and status are reset after
      ''' the hand-over.
      ''' </summary>
      Protected Sub InternalElevageRechercheNonReponse(ByVal dept As Departement)
         ParentCursorSetHourglass()
         ParentStatusSetInfo(FormIcons.Loupe, "Recherche des éditions sans réponse ...")

         Dim all As EditHistoViewElevageCollection = EditHistoViewElevageCollection.LoadAttenteReponse(Date.Now, Me.CodeModele, Me.Annee, dept)

         If all Is Nothing OrElse all.Count = 0 Then
            Me.InternalRechercheNonReponseResult(Nothing)
         Else
            Me.InternalRechercheNonReponseResult(all)
         End If
         ParentCursorSetDefaut()
         ParentResetAllStatusInfo()
      End Sub

      ''' <summary>
      ''' Same flow for reminders. nbJoursDernierEnvoi and maxRecords go to LoadARelancer with this
      ''' model and year, and an empty result is again passed on as Nothing.
      ''' </summary>
      Protected Sub InternalElevageRechercheRelance(ByVal maxRecords As Integer, ByVal nbJoursDernierEnvoi As Integer)
         ParentCursorSetHourglass()
         ParentStatusSetInfo(FormIcons.Loupe, "Recherche des éditions à relancer ...")

         Dim all As EditHistoElevageCollection = EditHistoElevageCollection.LoadARelancer(nbJoursDernierEnvoi, Me.CodeModele, Me.Annee, maxRecords)

         If all Is Nothing OrElse all.Count = 0 Then
            Me.InternalRechercheRelanceResult(Nothing)
         Else
            Me.InternalRechercheRelanceResult(all)
         End If
         ParentCursorSetDefaut()
         ParentResetAllStatusInfo()
      End Sub

   End Class

End Namespace
