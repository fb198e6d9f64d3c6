Imports System.ComponentModel

Imports GallaTor.Objets.Core
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports Lordaren.InterServices.Data

Imports Microsoft.Data.SqlClient

Namespace Editions

   ''' <summary>
   ''' Collection of the follow-ups (ranks) of one edition history record. Each item keeps a cached
   ''' maximum rank, and that cache must follow changes to the list.
   ''' </summary>
   <Serializable()>
   Public NotInheritable Class EditHistoSuiviFactCollection
      Inherits BaseUpdatableDataEntityCollection(Of EditHistoSuiviFact)

#Region " Methodes "

      ''' <summary>
      ''' Recherche et retourne le travailleur de données lié à cet objet et qui sera utilisé pour effectuer les opérations de mise à jour dans la base de données et de gestion de transactions (le cas échéant).
      ''' </summary>
      Protected Overrides ReadOnly Property UpdateDataWorker As DBWorker
         Get
            Return InterServicesDataWorker.NewInstance
         End Get
      End Property

      ''' <summary>
      ''' Adding or removing a follow-up changes the highest rank, so every active item reloads its
      ''' cached maximum before listeners are notified. Deleted items are not refreshed.
      ''' </summary>
      Protected Overrides Sub OnListChanged(ByVal e As System.ComponentModel.ListChangedEventArgs)
         ' The ListChanged event stays locked while items refresh. It is unlocked before the base
         ' call, so listeners get exactly this one notification afterwards.
         Dim g As Guid = LockListChangedEvent()
         For Each suivi In ActiveItems
            suivi.ForceReloadRangMaximum()
         Next
         UnlockListChangedEvent(g)
         MyBase.OnListChanged(e)
      End Sub

#End Region

#Region " Déclarations, constructeur "

      ''' <summary>
      ''' Constructeur par défaut
      ''' </summary>
      ''' <remarks></remarks>
      Private Sub New()
         MyBase.New()
      End Sub

      ''' <summary>
      ''' Constructeur à partir des données sérialisées
      ''' </summary>
      ''' <param name="info"></param>
      ''' <param name="context"></param>
      ''' <remarks></remarks>
      Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
                      ByVal context As System.Runtime.Serialization.StreamingContext)
         MyBase.New(info, context)
      End Sub

      <System.Security.SecurityCritical()>
      Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
         MyBase.GetObjectData(info, context)
      End Sub

      ''' <summary>
      ''' Créer un objet collection vide
      ''' </summary>
      Public Shared Shadows Function NewInstance() As EditHistoSuiviFactCollection
         Return New EditHistoSuiviFactCollection
      End Function

      ''' <summary>
      ''' Créer un objet collection à partir de la collection spécifiée
      ''' </summary>
      ''' <param name="queryResult"></param>
      Public Shared Shadows Function NewInstance(ByVal queryResult As IEnumerable(Of EditHistoSuiviFact)) As EditHistoSuiviFactCollection
         Dim cLink As EditHistoSuiviFactCollection = EditHistoSuiviFactCollection.NewInstance()
         cLink.InitializeCollection(queryResult)
         Return cLink
      End Function

#End Region

#Region " Loaders "

      ''' <summary>
      ''' Retourne la collection contenant les suivis d'édition historisée pour un code édition historisée donné.
      ''' </summary>
      ''' <param name="cdEditHisto"></param>
      ''' <returns></returns>
      ''' <remarks></remarks>
      Public Shared Function Load(ByVal cdEditHisto As Integer) As EditHistoSuiviFactCollection
         Return Load_Edit(cdEditHisto, Nothing)
      End Function

      ''' <summary>
      ''' Retourne la collection contenant les suivis d'édition historisée pour un code édition historisée donné.
      ''' </summary>
      ''' <param name="cdEditHisto"></param>
      ''' <param name="handler">Délégué recevant les événements concernant le cycle de vie des données. Indiquer la valeur <c>Nothing</c> pour ignorer l'appel de cet événement.</param>
      ''' <returns></returns>
      ''' <remarks></remarks>
      Public Shared Function Load(ByVal cdEditHisto As Integer, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As EditHistoSuiviFactCollection
         Return Load_Edit(cdEditHisto, handler)
      End Function

      Private Shared Function Load_Edit(ByVal cdEditHisto As Integer, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As EditHistoSuiviFactCollection
         ' A code of 0 or less means the parent is not saved yet, so an empty collection is
         ' returned without a query. A missing table gives Nothing instead.
         If (cdEditHisto <= 0) Then
            Return New EditHistoSuiviFactCollection
         End If

         Dim dbWorker As InterServicesDataWorker = InterServicesDataWorker.NewInstance
         Dim newCol As EditHistoSuiviFactCollection = EditHistoSuiviFactCollection.NewInstance
         ConnectDataProcessingEvents(newCol, dbWorker, handler)
         Dim dt As DataTable = dbWorker.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_EDI_HISTO_SUIVI", _
                                        New SqlParameter("@CdEditHisto", cdEditHisto))
         If (dt Is Nothing) Then
            newCol = Nothing
         Else
            newCol.Fill(True, False, dt)
         End If
         DisconnectDataProcessingEvents(newCol, dbWorker, handler)

         Return newCol
      End Function

#End Region

   End Class

End Namespace
