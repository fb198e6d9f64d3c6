' Loads lists of Tiers by Bellemex code, holder number (optionally at a search date), tiers
' identifier, or a name and commune pattern. Every internal loader follows the same path. It
' creates a data worker, connects the processing events, runs one stored procedure and fills the
' collection from the returned table. It then rebuilds each row through
' TransformCollectionSpecificType and disconnects the events. The public overloads differ only in
' whether a progress handler is passed; the shorter ones pass Nothing. A loader returns Nothing
' when the worker returns no table.
Imports System.Collections.ObjectModel
Imports System.Runtime.Serialization
Imports System.Security
Imports GallaTor.Core.Extensions
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Core.Extensions
Imports Lordaren.InterServices.Data
Imports Microsoft.Data.SqlClient

Namespace Lordaren.InterServices.Objets

   ''' <summary>
   ''' The constructors are private, so instances come only from NewInstance or the Load methods.
   ''' </summary>
   <Serializable()>
   Public NotInheritable Class TiersCollection

      Inherits BaseDataEntityCollection(Of Tiers)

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
      <SecurityCritical()> _
      Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)

         MyBase.GetObjectData(info, context)

      End Sub

#End Region

#Region " Méthodes fabriques "

      ''' <summary>
      ''' Initializes a new instance of the <see cref="TiersCollection"></see> class that is empty and has the default initial capacity.
      ''' </summary>
      ''' <returns>
      ''' Return  Initializes a new instance of the <see cref="TiersCollection"></see> class.
      ''' </returns>
      Public Shared Function NewInstance() As TiersCollection

         Return New TiersCollection

      End Function

      ''' <summary>
      ''' Initializes a new instance of the <see cref="TiersCollection"></see> class that is empty and has the default initial capacity.
      ''' </summary>
      ''' <param name="queryResult">The query result.</param>
      ''' <returns>
      ''' Return  Initializes a new instance of the <see cref="TiersCollection"></see> class.
      ''' </returns>
      Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of Tiers)) As TiersCollection

         ' InitializeCollection is inherited and fills the new collection from queryResult.
         Dim obj As TiersCollection = NewInstance()
         obj.InitializeCollection(queryResult)

         Return obj

      End Function

#End Region

#Region " Chargement de la liste des Tiers "

      Public Shared Function LoadCodeBellemex(ByVal codeBellemex As String) As TiersCollection

         ' Passes Nothing as the handler; the worker and event helpers receive that Nothing
         ' unchanged.
         Return InternalLoadCodeBellemex(codeBellemex, Nothing)

      End Function

      Public Shared Function LoadCodeBellemex(ByVal codeBellemex As String,
                                             ByVal handler As EventHandler(Of DataProcessingEventArgs)) As TiersCollection

         Return InternalLoadCodeBellemex(codeBellemex, handler)

      End Function

      Public Shared Function LoadNumDetenteur(ByVal numDetenteur As String) As TiersCollection

         Return InternalLoadNumDetenteur(numDetenteur, Nothing)

      End Function

      Public Shared Function LoadNumDetenteur(ByVal numDetenteur As String,
                                             ByVal handler As EventHandler(Of DataProcessingEventArgs)) As TiersCollection

            ' Same query as the handler-less overload, with the caller's handler attached.
            Return InternalLoadNumDetenteur(numDetenteur, handler)

      End Function

      Public Shared Function LoadNumDetenteur(ByVal numDetenteur As String, ByVal dtRech As DateTime) As TiersCollection

         ' This overload adds a search date and uses a different stored procedure from the
         ' overloads without dtRech.
         Return InternalLoadNumDetenteur(numDetenteur, dtRech, Nothing)

      End Function

      Public Shared Function LoadNumDetenteur(ByVal numDetenteur As String,
                                             ByVal dtRech As DateTime,
                                             ByVal handler As EventHandler(Of DataProcessingEventArgs)) As TiersCollection

         Return InternalLoadNumDetenteur(numDetenteur, dtRech, handler)

      End Function


      Public Shared Function LoadNumTiers(ByVal numeroTiers As IdentifiantTiers) As TiersCollection

         ' Checked here because InternalLoadNumTiers reads TypeTiers and Numero while building its
         ' parameters, which would fail on Nothing.
         If numeroTiers Is Nothing Then Throw New ArgumentNullException("numeroTiers")

         Return InternalLoadNumTiers(numeroTiers, Nothing)

      End Function

      Public Shared Function LoadNumTiers(ByVal numeroTiers As IdentifiantTiers,
                                          ByVal handler As EventHandler(Of DataProcessingEventArgs)) As TiersCollection

         ' Same guard as the overload without a handler.
         If numeroTiers Is Nothing Then Throw New ArgumentNullException("numeroTiers")

         Return InternalLoadNumTiers(numeroTiers, handler)

      End Function

      Public Shared Function LoadNomCommune(ByVal nom As String, ByVal commune As String) As TiersCollection

         ' Either argument may be null or empty. InternalLoadNomCommune turns that into a "%"
         ' pattern that matches every value.
         Return InternalLoadNomCommune(nom, commune, Nothing)

      End Function

      Public Shared Function LoadNomCommune(ByVal nom As String, ByVal commune As String,
                                               ByVal handler As EventHandler(Of DataProcessingEventArgs)) As TiersCollection

         Return InternalLoadNomCommune(nom, commune, handler)

      End Function

      ''' <summary>
      ''' Replaces each filled row with the object returned by Tiers.LoadTiers for its NumeroTiers
      ''' and DateDebutActivite, which costs one extra load per row. Rows for which LoadTiers gives
      ''' Nothing are dropped, so three rows with one failed reload give a two-item result in the
      ''' same order. A Nothing input passes through as Nothing.
      ''' </summary>
      Private Shared Function TransformCollectionSpecificType(ByVal colTiers As TiersCollection) As TiersCollection

         If colTiers Is Nothing Then
            Return Nothing
         Else

            ' A new collection is built instead of modifying colTiers while it is being
            ' enumerated.
            Dim result As TiersCollection = TiersCollection.NewInstance()

            For Each item As Tiers In colTiers

               Dim toAdd As Tiers = Tiers.LoadTiers(item.NumeroTiers, item.DateDebutActivite)
               If toAdd IsNot Nothing Then

                  result.Add(toAdd)

               End If

            Next

            Return result

         End If

      End Function

      Private Shared Function InternalLoadCodeBellemex(ByVal codeBellemex As String,
                                                      ByVal handler As EventHandler(Of DataProcessingEventArgs)) As TiersCollection

            Dim dataWorker As InterServicesDataWorker = InterServicesDataWorker.NewInstance()

            Dim obj As TiersCollection = TiersCollection.NewInstance()
            ' Pairs with DisconnectDataProcessingEvents at the end. Both calls take the same
            ' worker and handler, and the handler is Nothing for the overloads without one.
            ConnectDataProcessingEvents(obj, dataWorker, handler)

            Dim datTable As DataTable = dataWorker.GetDataTable(handler,
                                                            CommandType.StoredProcedure,
                                                            "dbo.sp_getcol_TIERS_CodeOctave",
                                                            New SqlParameter() {
                                                                  New SqlParameter("@CodeOctave", codeBellemex)
                                                                               })
            ' A Nothing table makes the whole load return Nothing instead of an empty collection,
            ' so callers must test for both.
            If datTable Is Nothing Then
                obj = Nothing
            Else

                obj.Fill(True, datTable)
                ' obj is reassigned, so the collection returned is the rebuilt one, not the one
                ' filled from the table.
                obj = TransformCollectionSpecificType(obj)

            End If

            ' At this point obj is either the rebuilt collection or Nothing when the query
            ' produced no table.
            DisconnectDataProcessingEvents(obj, dataWorker, handler)

            Return obj

      End Function

      Private Shared Function InternalLoadNumDetenteur(ByVal numDetenteur As String,
                                                       ByVal handler As EventHandler(Of DataProcessingEventArgs)) As TiersCollection

         Dim dataWorker As InterServicesDataWorker = InterServicesDataWorker.NewInstance()

         Dim obj As TiersCollection = TiersCollection.NewInstance
         ConnectDataProcessingEvents(obj, dataWorker, handler)

         ' Same shape as InternalLoadCodeBellemex; only the procedure and its single parameter
         ' differ.
         Dim datTable As DataTable = dataWorker.GetDataTable(handler,
                                                         CommandType.StoredProcedure,
                                                         "dbo.sp_getcol_TIERS_NumDet",
                                                         New SqlParameter() {
                                                                  New SqlParameter("@NumDetenteur", numDetenteur)
                                                                            })
         If datTable Is Nothing Then
            obj = Nothing
         Else

            obj.Fill(True, datTable)
            obj = TransformCollectionSpecificType(obj)

         End If

         DisconnectDataProcessingEvents(obj, dataWorker, handler)

         Return obj

      End Function


      Private Shared Function InternalLoadNumDetenteur(ByVal numDetenteur As String, ByVal dtRech As DateTime, 
                                                       ByVal handler As EventHandler(Of DataProcessingEventArgs)) As TiersCollection

            Dim dataWorker As InterServicesDataWorker = InterServicesDataWorker.NewInstance()

            Dim obj As TiersCollection = TiersCollection.NewInstance
            ConnectDataProcessingEvents(obj, dataWorker, handler)

            Dim datTable As DataTable = dataWorker.GetDataTable(handler,
                                                            CommandType.StoredProcedure,
                                                            "dbo.sp_getcol_TIERS_NumDet_DtRech",
                                                            New SqlParameter() {
                                                                  New SqlParameter("@NumDetenteur", numDetenteur),
                                                                  New SqlParameter("@DtRech", dtRech)
                                                                               })
            If datTable Is Nothing Then
                obj = Nothing
            Else

                obj.Fill(True, datTable)
                obj = TransformCollectionSpecificType(obj)

            End If

            DisconnectDataProcessingEvents(obj, dataWorker, handler)

            Return obj

      End Function

      Private Shared Function InternalLoadNumTiers(ByVal numeroTiers As IdentifiantTiers,
                                                   ByVal handler As EventHandler(Of DataProcessingEventArgs)) As TiersCollection

         Dim dataWorker As InterServicesDataWorker = InterServicesDataWorker.NewInstance()

         Dim obj As TiersCollection = TiersCollection.NewInstance()
         ConnectDataProcessingEvents(obj, dataWorker, handler)

         ' CObj makes the compiler choose the SqlParameter(String, Object) constructor, so both
         ' parts of the identifier are sent as parameter values whatever their declared types.
         Dim datTable As DataTable = dataWorker.GetDataTable(handler,
                                                             CommandType.StoredProcedure,
                                                             "dbo.sp_getcol_TIERS_NumTiers",
                                                             New SqlParameter() {
                                                                           New SqlParameter("@TypeTiers", CObj(numeroTiers.TypeTiers)),
                                                                           New SqlParameter("@NumeroTiers", CObj(numeroTiers.Numero))
                                                                               })
         If datTable Is Nothing Then
            obj = Nothing
         Else

            obj.Fill(True, datTable)
            obj = TransformCollectionSpecificType(obj)

         End If

         DisconnectDataProcessingEvents(obj, dataWorker, handler)

         Return obj

      End Function

      Private Shared Function InternalLoadNomCommune(ByVal denomination As String, ByVal commune As String,
                                                     ByVal handler As EventHandler(Of DataProcessingEventArgs)) As TiersCollection

         Dim dataWorker As InterServicesDataWorker = InterServicesDataWorker.NewInstance()

         Dim obj As TiersCollection = TiersCollection.NewInstance()
         ConnectDataProcessingEvents(obj, dataWorker, handler)

         'Les données nom seront comparées avec "l'équivalent" d'un LIKE.
         'Elles seront donc formatées pour que le caractère de remplacement % se retrouve au début et à la fin
         '-		Si ces 2 caractères ne sont pas présent (en début), ils seront ajoutés.
         Dim oPrmDenomination As New SqlParameter("@Denomination", SqlDbType.VarChar, 100)
         ' Both parameters are declared VarChar of length 100, so the padded patterns are sent
         ' with that type and size.
         Dim oPrmCommune As New SqlParameter("@Commune", SqlDbType.VarChar, 100)

         ' Builds a LIKE pattern. Nothing or "" becomes "%". "dupont" becomes "%dupont%". "%dup"
         ' stays "%dup" and then gains the trailing "%". A value of only spaces trims to "", gets
         ' "%" prepended, already ends with "%", and so stays "%".
         If String.IsNullOrEmpty(denomination) Then
            denomination = "%"
         Else
            denomination = denomination.Trim()
            If Not denomination.StartsWith("%", StringComparison.OrdinalIgnoreCase) Then
               denomination = "%" & denomination
            End If
            If Not denomination.EndsWith("%", StringComparison.OrdinalIgnoreCase) Then
               denomination = denomination & "%"
            End If
         End If

         ' Same padding as the denomination. " Lyon " is trimmed to "Lyon" and sent as "%Lyon%".
         If String.IsNullOrEmpty(commune) Then
            commune = "%"
         Else
            commune = commune.Trim()
            If Not commune.StartsWith("%", StringComparison.OrdinalIgnoreCase) Then
               commune = "%" & commune
            End If
            If Not commune.EndsWith("%", StringComparison.OrdinalIgnoreCase) Then
               commune = commune & "%"
            End If
         End If

         ' Values are assigned only after padding, so the procedure always receives the final
         ' pattern.
         oPrmDenomination.Value = SqlServerWorker.FillParameter(denomination)
         oPrmCommune.Value = SqlServerWorker.FillParameter(commune)

         '( Les doublons sont filtres par la procedure stockee *)
         Dim datTable As DataTable = dataWorker.GetDataTable(handler,
                                                             CommandType.StoredProcedure,
                                                             "dbo.sp_getcol_TIERS_DenominationCommune",
                                                             New SqlParameter() {
                                                                        oPrmDenomination, oPrmCommune})
         ' Same Nothing-on-no-table rule as the other loaders.
         If datTable Is Nothing Then
            obj = Nothing
         Else

            obj.Fill(True, datTable)
            ' creer collection avec la classe Tiers (et non TiersDetenteur)
            obj = TransformCollectionSpecificType(obj)

         End If

         ' Receives obj after reassignment, as in the other loaders.
         DisconnectDataProcessingEvents(obj, dataWorker, handler)

         Return obj

      End Function

#End Region

   End Class

End Namespace
