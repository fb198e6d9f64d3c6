' Abstract Elevage publipostage that receives its year directly and leaves years, document type
' and organisation code to subclasses. Its four capability flags are fixed in the constructor from
' CheckInterface results and then sealed. Saving accepts only Elevage history views. Two protected
' helpers search for unanswered editions and for reminders, turning an empty result into Nothing
' before handing it to the base.
Option Strict On

Imports Lordaren.Elevage.Editions.GroupeDocuments
Imports Lordaren.Elevage.Data
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References
Imports GallaTor.UI.Core

Namespace Elevage.Editions.Publipostages

   Public MustInherit Class ElevageBasePublipostage(Of TEntity As DataEntity)
      Inherits BaseOfficeInteropPublipostage(Of TEntity)
      Implements IElevageCapaciteEdition

      Private ReadOnly _CanEditMasse As Boolean
      Private ReadOnly _CanEditPonctuelle As Boolean
      Private ReadOnly _CanEditRelance As Boolean
      Private ReadOnly _CanSuiviReponse As Boolean

      Private _Annee As Annee

      ''' <summary>
      ''' Rejects a Nothing year, then caches the four capability flags so later reads never query
      ''' CheckInterface again.
      ''' </summary>
      Protected Sub New(ByVal annee As Annee)
         If annee Is Nothing Then
            Throw New ArgumentNullException(NameOf(annee))
         End If

         _Annee = annee

         ' True when either IEditionMasse or IEditionMasseElevage is found; the non-short-circuit
         ' Or still runs both checks.
         _CanEditMasse = MyBase.CheckInterface(GetType(IEditionMasse)) Or
                               MyBase.CheckInterface(GetType(IEditionMasseElevage))

         ' Checks IEditionPonctuelle closed over TEntity, so the result depends on this class's
         ' entity type.
         _CanEditPonctuelle = MyBase.CheckInterface(GetType(IEditionPonctuelle(Of TEntity)))
         _CanEditRelance = MyBase.CheckInterface(GetType(IEditionRelance))
         _CanSuiviReponse = MyBase.CheckInterface(GetType(ISuiviReponse))
      End Sub

      ''' <summary>
      ''' Shadows with MustOverride: each concrete subclass must state years, document type and
      ''' organisation, which also implement IElevageCapaciteEdition.
      ''' </summary>
      Public Shadows MustOverride ReadOnly Property Annees As AnneeCollection Implements IElevageCapaciteEdition.Annees
      Public Shadows MustOverride ReadOnly Property TypeDocument As TypeDocEdit Implements IElevageCapaciteEdition.TypeDocument
      Public MustOverride Shadows ReadOnly Property CodeOrganisme As String Implements IElevageCapaciteEdition.CodeOrganisme

      ''' <summary>
      ''' Sealed, so a subclass cannot report anything other than the value computed in the
      ''' constructor.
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
      ''' A view that is not an EditHistoViewElevage is left unsaved and reported as False.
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
      ''' Searches histories awaiting an answer as of Date.Now for this model, year and department.
      ''' A Nothing or empty load reaches InternalRechercheNonReponseResult as Nothing. The cursor
      ''' and status are restored only after that hand-over.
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
      ''' Passes nbJoursDernierEnvoi, the model, the year and maxRecords to LoadARelancer. The
      ''' result goes to InternalRechercheRelanceResult, or Nothing when it is empty.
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
