Imports System.Runtime.Serialization
Imports System.Security
Imports GallaTor.Data
Imports GallaTor.Objets.Core
Imports Lordaren.InterServices.Data
Imports Microsoft.Data.SqlClient

Namespace Lordaren.Bellemex.Objets

   ''' <summary>
   ''' Collection holding every staff member, used to build the shared Acteur cache. Its items are
   ''' kept as filled and are not reloaded one by one.
   ''' </summary>
   <Serializable()>
   Public NotInheritable Class ActeurCollection

      Inherits BaseDataEntityCollection(Of Acteur)

#Region " Constructeur "

      Private Sub New()

         MyBase.New()

      End Sub

#End Region

#Region " Constructeur de désérialisation "

      Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

         MyBase.New(info, context)

      End Sub

      ''' <summary>Populates a <see cref="T:System.Runtime.Serialization.SerializationInfo"></see> with the data needed to serialize the target object.</summary>
      ''' <param name="info">The <see cref="T:System.Runtime.Serialization.SerializationInfo"></see> to populate with data.</param>
      ''' <param name="context">The destination (see <see cref="T:System.Runtime.Serialization.StreamingContext"></see>) for this serialization.</param>
      ''' <exception cref="T:System.Security.SecurityException">The caller does not have the required permission.</exception>
      <SecurityCritical()>
      Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)

         MyBase.GetObjectData(info, context)

      End Sub

#End Region

#Region " Méthodes fabriques "

      ''' <summary>
      ''' Initializes a new instance of the <see cref="ActeurCollection"></see> class that is empty and has the default initial capacity.
      ''' </summary>
      ''' <returns>
      ''' Return  Initializes a new instance of the <see cref="ActeurCollection"></see> class.
      ''' </returns>
      Public Shared Function NewInstance() As ActeurCollection

         Return New ActeurCollection

      End Function

      ''' <summary>
      ''' Initializes a new instance of the <see cref="ActeurCollection"></see> class that is empty and has the default initial capacity.
      ''' </summary>
      ''' <param name="queryResult">The query result.</param>
      ''' <returns>
      ''' Return  Initializes a new instance of the <see cref="ActeurCollection"></see> class.
      ''' </returns>
      Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of Acteur)) As ActeurCollection

         Dim obj As ActeurCollection = NewInstance()
         obj.InitializeCollection(queryResult)

         Return obj

      End Function

#End Region

#Region " Chargement de la liste des Acteurs "

      Public Shared Function Load() As ActeurCollection

         Return InternalLoad(Nothing)

      End Function

      Public Shared Function Load(ByVal handler As EventHandler(Of DataProcessingEventArgs)) As ActeurCollection

         Return InternalLoad(handler)

      End Function

      ''' <summary>
      ''' Returns Nothing when no table comes back, and an empty collection when the procedure
      ''' returns no rows.
      ''' </summary>
      Private Shared Function InternalLoad(ByVal handler As EventHandler(Of DataProcessingEventArgs)) As ActeurCollection

         Dim dataWorker As InterServicesDataWorker = InterServicesDataWorker.NewInstance()

         Dim obj As ActeurCollection = ActeurCollection.NewInstance()
         ConnectDataProcessingEvents(obj, dataWorker, handler)

         ' The procedure takes no arguments, hence the empty parameter array.
         Dim datTable As DataTable = dataWorker.GetDataTable(handler,
                                                             CommandType.StoredProcedure,
                                                             "octave.sp_getcol_ACTOR_All",
                                                             New SqlParameter() {}
                                                            )
         If datTable Is Nothing Then
            obj = Nothing
         Else

            ' Unlike the Tiers loads, the filled items are returned as they are, with no per-item
            ' reload.
            obj.Fill(True, datTable)

         End If

         DisconnectDataProcessingEvents(obj, dataWorker, handler)

         Return obj

      End Function

#End Region

   End Class

End Namespace
