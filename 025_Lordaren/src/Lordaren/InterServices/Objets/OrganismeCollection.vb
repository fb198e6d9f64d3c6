' Loads reference organisms from the database through one of five stored procedures. The procedure
' is chosen by the filter the caller gives: none, the external flag, an activity date, both of
' those, or an accounting entity. Each public Load overload forwards to the private InternalLoad
' for the same filter. That method creates a data worker and an empty collection, wires the
' optional progress handler to both, reads a DataTable, fills the collection and unwires the
' handler. The GetOrganismeCollection methods keep shared results per filter and return the same
' instance until ResetCollection clears them.
#Region " Imports "

Imports Microsoft.Data.SqlClient
Imports GallaTor.Data
Imports Lordaren.InterServices.Data
Imports GallaTor.Objets.Core

#End Region

Namespace Lordaren.InterServices.Objets

  ''' -----------------------------------------------------------------------------
  ''' Project	 : InterServices
  ''' Class	 : Objets.OrganismeCollection
  ''' 
  ''' -----------------------------------------------------------------------------
  ''' <summary>
  ''' Collection non synchrone d'objets <see cref="Organisme" />.
  ''' </summary>
  <Serializable()> _
  Public NotInheritable Class OrganismeCollection
    Inherits BaseInterServicesUpdatableDataEntityCollection(Of Organisme)

#Region " Constructors "

    ''' <summary>
    ''' Private, so instances come only from NewInstance or the Load factories.
    ''' </summary>
    Private Sub New()
      MyBase.New()

    End Sub

    ''' <summary>
    ''' Deserialization constructor; it and GetObjectData pass everything to the base collection.
    ''' </summary>
    Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
      MyBase.New(info, context)
    End Sub

    <System.Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
      MyBase.GetObjectData(info, context)
    End Sub

    Public Shared Function NewInstance() As OrganismeCollection
      Return New OrganismeCollection()
    End Function

    ''' <summary>
    ''' Wraps an existing sequence, such as a filtered query over a cached collection, in a new
    ''' collection through the base InitializeCollection, with no database access.
    ''' </summary>
    Public Shared Function NewInstance( _
       ByVal queryResult As IEnumerable(Of Organisme)) _
            As OrganismeCollection

      Dim col As OrganismeCollection = NewInstance()
      col.InitializeCollection(queryResult)
      Return col

    End Function

#End Region

#Region "Factory Methods"

    ''' <summary>
    ''' Without arguments the whole table is read; every Load overload returns Nothing when the
    ''' worker returns no table.
    ''' </summary>
    Public Shared Function Load() As OrganismeCollection
      Return InternalLoad(Nothing)
    End Function

    Public Shared Function Load(ByVal handler As EventHandler(Of DataProcessingEventArgs)) As OrganismeCollection
      Return InternalLoad(handler)
    End Function

    Public Shared Function Load(ByVal bWithExterne As Boolean) As OrganismeCollection
      Return InternalLoad(bWithExterne, Nothing)
    End Function

    Public Shared Function Load(ByVal bWithExterne As Boolean, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As OrganismeCollection
      Return InternalLoad(bWithExterne, handler)
    End Function

    Public Shared Function Load(ByVal dtActivite As Date) As OrganismeCollection
      Return InternalLoad(dtActivite, Nothing)
    End Function

    Public Shared Function Load(ByVal dtActivite As Date, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As OrganismeCollection
      Return InternalLoad(dtActivite, handler)
    End Function

    Public Shared Function Load(ByVal dtActivite As Date, ByVal bWithExterne As Boolean) As OrganismeCollection
      Return InternalLoad(dtActivite, bWithExterne, Nothing)
    End Function

    Public Shared Function Load(ByVal dtActivite As Date, ByVal bWithExterne As Boolean, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As OrganismeCollection
      Return InternalLoad(dtActivite, bWithExterne, handler)
    End Function

    Public Shared Function Load(ByVal compta As Comptabilite) As OrganismeCollection
      Return InternalLoad(compta, Nothing)
    End Function

    Public Shared Function Load(ByVal compta As Comptabilite, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As OrganismeCollection
      Return InternalLoad(compta, handler)
    End Function

    ''' <summary>
    ''' Every InternalLoad follows the same order: connect the handler to the collection and worker,
    ''' run the procedure, fill, then disconnect. The disconnect still runs when col has become
    ''' Nothing.
    ''' </summary>
    Private Shared Function InternalLoad(ByVal handler As EventHandler(Of DataProcessingEventArgs)) As OrganismeCollection
      Dim dao As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
      Dim col As OrganismeCollection = OrganismeCollection.NewInstance()

      BaseDataEntityCollection(Of Organisme).ConnectDataProcessingEvents(col, dao, handler)
      Dim dt As DataTable = dao.GetDataTable(handler, _
            CommandType.StoredProcedure, _
            "dbo.sp_getcol_REF_ORGANISME_All")

      ' A missing table is reported as a Nothing collection rather than an empty one, so callers
      ' can tell a failed read from a read that found no rows.
      If dt Is Nothing Then
        col = Nothing
      Else
        col.Fill(True, dt)
      End If
      BaseDataEntityCollection(Of Organisme).DisconnectDataProcessingEvents(col, dao, handler)

      Return col
    End Function

    Private Shared Function InternalLoad(ByVal bWithExterne As Boolean, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As OrganismeCollection
      Dim dao As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
      Dim col As OrganismeCollection = OrganismeCollection.NewInstance()

      BaseDataEntityCollection(Of Organisme).ConnectDataProcessingEvents(col, dao, handler)
      Dim dt As DataTable = dao.GetDataTable(handler, _
            CommandType.StoredProcedure, _
            "dbo.sp_getcol_REF_ORGANISME_WithExterne", _
            New SqlParameter("@EstExterne", bWithExterne))

      If dt Is Nothing Then
        col = Nothing
      Else
        col.Fill(True, dt)
      End If
      BaseDataEntityCollection(Of Organisme).DisconnectDataProcessingEvents(col, dao, handler)

      Return col
    End Function

    Private Shared Function InternalLoad(ByVal dtActivite As Date, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As OrganismeCollection

      ' In VB, comparing a Date with Nothing tests for Date.MinValue, the structure's default, so
      ' an unset date is rejected before any database call.
      If dtActivite = Nothing Then
        Throw New ArgumentNullException("dtActivite")
      End If

      Dim dao As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
      Dim col As OrganismeCollection = OrganismeCollection.NewInstance()

      BaseDataEntityCollection(Of Organisme).ConnectDataProcessingEvents(col, dao, handler)
      Dim dt As DataTable = dao.GetDataTable(handler, _
            CommandType.StoredProcedure, _
            "dbo.sp_getcol_REF_ORGANISME_DtActivite", _
            New SqlParameter("@DtActivite", dtActivite))

      If dt Is Nothing Then
        col = Nothing
      Else
        col.Fill(True, dt)
      End If
      BaseDataEntityCollection(Of Organisme).DisconnectDataProcessingEvents(col, dao, handler)

      Return col
    End Function

    ''' <summary>
    ''' Same guard as the date-only loader; here both parameters go to the combined procedure.
    ''' </summary>
    Private Shared Function InternalLoad(ByVal dtActivite As Date, ByVal bWithExterne As Boolean, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As OrganismeCollection

      If dtActivite = Nothing Then
        Throw New ArgumentNullException("dtActivite")
      End If

      Dim dao As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
      Dim col As OrganismeCollection = OrganismeCollection.NewInstance()

      BaseDataEntityCollection(Of Organisme).ConnectDataProcessingEvents(col, dao, handler)
      Dim dt As DataTable = dao.GetDataTable(handler, _
            CommandType.StoredProcedure, _
            "dbo.sp_getcol_REF_ORGANISME_DtActiviteWithExterne", _
            New SqlParameter("@DtActivite", dtActivite), _
            New SqlParameter("@EstExterne", bWithExterne))

      If dt Is Nothing Then
        col = Nothing
      Else
        col.Fill(True, dt)
      End If
      BaseDataEntityCollection(Of Organisme).DisconnectDataProcessingEvents(col, dao, handler)

      Return col
    End Function

    ''' <summary>
    ''' compta must not be Nothing; only its IdComptabilite is used.
    ''' </summary>
    Private Shared Function InternalLoad(ByVal compta As Comptabilite, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As OrganismeCollection
      If compta Is Nothing Then Throw New ArgumentNullException("compta")

      Dim dao As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
      Dim col As OrganismeCollection = OrganismeCollection.NewInstance()

      BaseDataEntityCollection(Of Organisme).ConnectDataProcessingEvents(col, dao, handler)
      Dim dt As DataTable = dao.GetDataTable(handler, _
            CommandType.StoredProcedure, _
            "dbo.sp_getcol_REF_ORGANISME_Comptabilite", _
            New SqlParameter("@CodeComptabilite", compta.IdComptabilite))

      If dt Is Nothing Then
        col = Nothing
      Else
        col.Fill(True, dt)
      End If
      BaseDataEntityCollection(Of Organisme).DisconnectDataProcessingEvents(col, dao, handler)

      Return col
    End Function

#End Region

#Region "Cache mgt"

    ''' <summary>
    ''' Lazily filled caches shared by all callers; each stays Nothing until its first Get call and
    ''' becomes Nothing again after ResetCollection.
    ''' </summary>
    Private Shared _ColOrganismeAll As OrganismeCollection
    Private Shared _ColOrganismeWithExterne As OrganismeCollection
    Private Shared _ColOrganismeNoExterne As OrganismeCollection
    ''' <summary>
    ''' Keyed by IdComptabilite, with one loaded collection per accounting entity.
    ''' </summary>
    Private Shared _DicOrganismeCompta As Dictionary(Of String, OrganismeCollection)

    ''' <summary>
    ''' A failed Load returns Nothing and leaves the cache empty, so the next call queries the
    ''' database again.
    ''' </summary>
    Public Shared Function GetOrganismeCollection() As OrganismeCollection

      If _ColOrganismeAll Is Nothing Then _ColOrganismeAll = Load()

      Return _ColOrganismeAll
    End Function

    ''' <summary>
    ''' True and False map to two distinct caches, so each flag value is loaded once and then reused
    ''' until a reset.
    ''' </summary>
    Public Shared Function GetOrganismeCollection(ByVal bWithExterne As Boolean) As OrganismeCollection

      If bWithExterne Then
        If _ColOrganismeWithExterne Is Nothing Then _ColOrganismeWithExterne = Load(bWithExterne)

        Return _ColOrganismeWithExterne
      End If

      If _ColOrganismeNoExterne Is Nothing Then _ColOrganismeNoExterne = Load(bWithExterne)

      Return _ColOrganismeNoExterne
    End Function

    Public Shared Function GetOrganismeCollection(ByVal compta As Comptabilite) As OrganismeCollection
      If compta Is Nothing Then Throw New ArgumentNullException("compta")

      If _DicOrganismeCompta Is Nothing Then _DicOrganismeCompta = New Dictionary(Of String, OrganismeCollection)

      ' Unlike the other caches, the first result for an IdComptabilite is stored even when Load
      ' returns Nothing. That Nothing is then returned for the same key until ResetCollection.
      If Not _DicOrganismeCompta.ContainsKey(compta.IdComptabilite) Then _DicOrganismeCompta.Add(compta.IdComptabilite, Load(compta))

      Return _DicOrganismeCompta.Item(compta.IdComptabilite)
    End Function

    ''' <summary>
    ''' The dictionary is discarded rather than cleared, so it is recreated on the next accounting
    ''' lookup. Collections already handed out stay with their callers, and later Get calls load
    ''' fresh ones.
    ''' </summary>
    Friend Shared Sub ResetCollection()
      _ColOrganismeAll = Nothing
      _ColOrganismeWithExterne = Nothing
      _ColOrganismeNoExterne = Nothing
      _DicOrganismeCompta = Nothing
    End Sub

#End Region

  End Class

End Namespace
