' Defines a zone entity with an integer key and a label, a lazily built lookup of all zones, and
' the collection used to load them. A single zone is read through ede.sp_get_CL_ZONES, and Delete
' first asks ede.sp_getused_CL_ZONES whether the zone is in use. The shared lookup is built on
' first use from ZoneCLCollection.Load, which runs ede.sp_getcol_CL_ZONES_All. Key 0 is then added
' to it, mapped to an unsaved placeholder zone. Serialization writes the base data before the
' label, and reading must follow the same order.
Imports System.Runtime.Serialization
Imports GallaTor.Data.SqlServer
Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports GallaTor.UI.Core
Imports Lordaren.Elevage.Data
Imports Microsoft.Data.SqlClient

Namespace Elevage.Objets.ControlePerfLait

#Region "Classe ZoneCL"

    <Serializable()>
    Public NotInheritable Class ZoneCL
        Inherits EdeUpdatableDataEntity
        Implements ICopyable(Of ZoneCL)

        Private _Libelle As String
        ''' <summary>
        ''' One lookup shared by every ZoneCL. It stays Nothing until the Dictionary property first
        ''' builds it, and ResetDictionary sets it back to Nothing so that the next access reloads
        ''' it from the database.
        ''' </summary>
        Private Shared _DicZoneCL As ZoneCLDictionary

#Region "Constructeurs"

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Used by Load, which passes row position 1.
        ''' </summary>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        <System.Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region "Sérialisation"

        ''' <summary>
        ''' The label is written after the base data. InternalDeserializeOwnedData must read the
        ''' fields in this exact order, or every later value is read misaligned.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(writer As GallaTor.FastSerializer.SerializationWriter, context As Object)
            If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))

            MyBase.InternalSerializeOwnedData(writer, context)

            writer.WriteOptimized(_Libelle)
        End Sub

        Protected Overrides Sub InternalDeserializeOwnedData(reader As GallaTor.FastSerializer.SerializationReader, context As Object)
            If reader Is Nothing Then Throw New ArgumentNullException(NameOf(reader))

            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader
                _Libelle = .ReadOptimizedString()
            End With
        End Sub

#End Region

#Region "ICopyable"
        Public Shadows Function Copy() As ZoneCL Implements ICopyable(Of ZoneCL).Copy
            Return DirectCast(MyBase.CopyCore(), ZoneCL)
        End Function
#End Region

#Region "Implémentation des membres de la classe de base"

        ''' <summary>
        ''' Re-queries the database with the current key, so a reload always reflects the stored row
        ''' rather than any unsaved edits.
        ''' </summary>
        Protected Overrides ReadOnly Property ReloadDataRow As DataRow
            Get
                Return ReadData(IdZoneCL)
            End Get
        End Property

        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            If dRow Is Nothing Then Throw New ArgumentNullException(NameOf(dRow))

            ' The key comes from the IdZoneCL column, and the IdZoneCL property reads it back
            ' through DatabasePrimaryKeyValue. A DBNull label becomes an empty string through
            ' ToString, and OnValidating then rejects that empty label.
            SetObjectDatabasePrimaryKeyValue(CInt(dRow("IdZoneCL")))
            _Libelle = dRow("Libelle").ToString()
        End Sub

        ''' <summary>
        ''' The base validation runs first. This check can only set Validated to False, never back
        ''' to True, so a failure from the base class still stands.
        ''' </summary>
        Protected Overrides Sub OnValidating(ByVal e As ValidatingEventArgs)
            If e Is Nothing Then Throw New ArgumentNullException(NameOf(e))

            MyBase.OnValidating(e)

            ' Nothing and an empty string are both refused. A label made only of spaces passes
            ' this test.
            If String.IsNullOrEmpty(Libelle) Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le libelle pour la zone est obligatoire !")
                e.Validated = False
            End If
        End Sub

        ''' <summary>
        ''' The usage query runs before any deletion. When the zone is in use, a message is shown
        ''' and False is returned without calling the base Delete. For example, zone 3 labelled
        ''' "Nord" gives the message "La zone CL '3 - Nord' ne peut être supprimée…".
        ''' </summary>
        Public Overrides Function Delete() As Boolean
            Dim bReturn As Boolean

            If EstUtilise Then
                UserMessage.MessageCritical(WarnTitleSuppressionImpossible, "La zone CL '{0} - {1}' ne peut être supprimée car des agents sont rattachés à cette zone !", IdZoneCL, Libelle)
                bReturn = False
            Else
                bReturn = MyBase.Delete()
            End If

            Return bReturn
        End Function

        Public Overrides ReadOnly Property IdentiteEntiteMetier As String
            Get
                Return IdZoneCL.ToNumberInvariantString()
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier As String
            Get
                Return "Zone CL"
            End Get
        End Property

#End Region

#Region "Propriétés"

        Public ReadOnly Property IdZoneCL As Integer
            Get
                Return CInt(DatabasePrimaryKeyValue)
            End Get
        End Property

        Public Property Libelle As String
            Get
                Return _Libelle
            End Get
            Set(value As String)
                ' Change events fire only when the value really differs. Object.Equals treats two
                ' Nothing values as equal, but Nothing and an empty string as different.
                If Not Object.Equals(_Libelle, value) Then
                    OnPropertyChanging(NameOf(Libelle))
                    _Libelle = value
                    OnPropertyChanged(NameOf(Libelle))
                End If
            End Set
        End Property

        ''' <summary>
        ''' Not cached: each read runs a stored procedure call through IsUsed.
        ''' </summary>
        Public ReadOnly Property EstUtilise As Boolean
            Get
                Return IsUsed(Me)
            End Get
        End Property

#End Region

#Region "Opérations BD"

        Private Shared Function ReadData(ByVal id As Integer) As DataRow
            Return EdeDataWorker.NewInstance().GetDataRow(
                CommandType.StoredProcedure,
                "ede.sp_get_CL_ZONES",
                {New SqlParameter("@IdZoneCL", id)}
            )
        End Function

        Private Shared Function IsUsed(ByVal z As ZoneCL) As Boolean
            If z Is Nothing Then Throw New ArgumentNullException(NameOf(z))

            ' Any count above zero means the zone is in use. For example, a scalar of 2 gives True
            ' and a scalar of 0 gives False.
            Return CInt(EdeDataWorker.NewInstance().ExecuteScalar(
                CommandType.StoredProcedure,
                "ede.sp_getused_CL_ZONES",
                {New SqlParameter("@IdZoneCL", z.IdZoneCL)}
            )) > 0
        End Function

        ''' <summary>
        ''' Always queries the database. It does not consult the shared lookup, so it returns a
        ''' fresh instance, not the cached one.
        ''' </summary>
        Public Shared Function Load(ByVal id As Integer) As ZoneCL
            Return New ZoneCL(ReadData(id), 1)
        End Function

#End Region

#Region "Dictionnaire"

        ''' <summary>
        ''' Built on the first read only. Later reads return the same instance until _DicZoneCL is
        ''' cleared.
        ''' </summary>
        Private Shared ReadOnly Property Dictionary As ZoneCLDictionary
            Get
                If _DicZoneCL Is Nothing Then
                    _DicZoneCL = ZoneCLDictionary.Load()
                End If

                Return _DicZoneCL
            End Get
        End Property

        ''' <summary>
        ''' Returns Nothing for an unknown id. Key 0 returns the placeholder stored when the lookup
        ''' was built.
        ''' </summary>
        Public Shared Function GetZoneCL(ByVal idZone As Integer) As ZoneCL
            If Not Dictionary.ContainsKey(idZone) Then
                Return Nothing
            End If

            Return Dictionary.Item(idZone)
        End Function

        ''' <summary>
        ''' True for 0 as well, because the lookup always contains the placeholder under that key.
        ''' </summary>
        Public Shared Function ZoneCLExists(ByVal idZone As Integer) As Boolean
            Return Dictionary.ContainsKey(idZone)
        End Function

        Private Shared Sub ResetDictionary()
            _DicZoneCL = Nothing
        End Sub

        ''' <summary>
        ''' Each access builds a new, unsaved ZoneCL labelled "[Pas de zone]", so two reads never
        ''' return the same instance.
        ''' </summary>
        Public Shared ReadOnly Property EmptyZone As ZoneCL
            Get
                Return New ZoneCL() With {.Libelle = "[Pas de zone]"}
            End Get
        End Property

        <Serializable()>
        Private NotInheritable Class ZoneCLDictionary
            Inherits System.Collections.Generic.Dictionary(Of Integer, ZoneCL)

            Private Sub New()
                MyBase.New()
            End Sub

            ''' <summary>
            ''' Keys each zone by IdZoneCL. Dictionary.Add throws ArgumentException if two zones
            ''' share an id.
            ''' </summary>
            Public Sub New(ByVal queryResult As IEnumerable(Of ZoneCL))
                MyBase.New()

                For Each z As ZoneCL In queryResult
                    MyBase.Add(z.IdZoneCL, z)
                Next
            End Sub

            Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
                MyBase.New(info, context)
            End Sub

            <System.Security.SecurityCritical()>
            Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
                MyBase.GetObjectData(info, context)
            End Sub

            Public Shared Function Load() As ZoneCLDictionary
                ' The From initializer calls Add(0, EmptyZone) after the constructor runs. That
                ' Add throws if the loaded zones already include an id of 0. If
                ' ZoneCLCollection.Load returns Nothing, the For Each in the constructor fails on
                ' the Nothing sequence.
                Return New ZoneCLDictionary(ZoneCLCollection.Load()) From {{0, ZoneCL.EmptyZone}}
            End Function

        End Class

#End Region

    End Class

#End Region

#Region "Collection de ZoneCL"

#Region "Classe"

    ''' <summary>
    ''' Loads every zone in one query. It serves as the source for ZoneCLDictionary.Load.
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class ZoneCLCollection
        Inherits BaseEdeUpdatableDataEntityCollection(Of ZoneCL)

#Region "Constructeurs"

        Private Sub New()
        End Sub

        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        <System.Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region "Création d'instance"

        Public Shared Shadows Function NewInstance() As ZoneCLCollection
            Return New ZoneCLCollection()
        End Function

        ''' <summary>
        ''' Builds the collection from an existing sequence without touching the database.
        ''' </summary>
        Public Shared Shadows Function NewInstance(ByVal queryResult As IEnumerable(Of ZoneCL)) As ZoneCLCollection
            Dim objReturn As ZoneCLCollection = NewInstance()
            objReturn.InitializeCollection(queryResult)

            Return objReturn

        End Function

        Public Shared Shadows Function Load() As ZoneCLCollection
            Return InternalLoad(Nothing)
        End Function

        Public Shared Shadows Function Load(ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As ZoneCLCollection
            Return InternalLoad(handler)
        End Function

        ''' <summary>
        ''' Same order as the other loaders: attach the handler, read the table, fill the
        ''' collection, then detach the handler.
        ''' </summary>
        Private Shared Function InternalLoad(handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As ZoneCLCollection
            Dim dataWorker As EdeDataWorker = EdeDataWorker.NewInstance()
            Dim objReturn As ZoneCLCollection = NewInstance()

            ConnectDataProcessingEvents(objReturn, dataWorker, handler)

            Dim dTable As DataTable = dataWorker.GetDataTable(handler, CommandType.StoredProcedure, "ede.sp_getcol_CL_ZONES_All")

            ' A missing table makes Load return Nothing, and ZoneCLDictionary.Load passes that
            ' Nothing straight to its constructor.
            If dTable Is Nothing Then
                objReturn = Nothing
            Else
                objReturn.Fill(True, dTable)
            End If

            DisconnectDataProcessingEvents(objReturn, dataWorker, handler)

            Return objReturn
        End Function

#End Region

    End Class

#End Region

#End Region

End Namespace
