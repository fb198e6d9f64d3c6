' Represents an application of the security module, identified by a numeric key and a unique code,
' and persists it through stored procedures. Validation requires a name and a code and, on insert,
' rejects a code already stored. Deletion is refused while the usage query reports attached rows.
' Shared lookups by code or by key use two dictionaries, each filled from a full collection load
' on first use and reused until reset. The collection class loads every application from one
' stored procedure and feeds those dictionaries.
Imports System.Runtime.Serialization
Imports GallaTor.Objets.Core
Imports GallaTor.Data
Imports System.Collections.Generic
Imports Lordaren.Progs.Data
Imports System.Data
Imports GallaTor.UI.Core
Imports GallaTor.Extensions
Imports Microsoft.Data.SqlClient
Imports GallaTor.FastSerializer

Namespace Lordaren.Progs.Objets.Security
    <Serializable()> _
    Public NotInheritable Class LordarenApplication
        Inherits ProgsUpdatableDataEntity

        ''' <summary>
        ''' Display name, returned by ToString and required by validation.
        ''' </summary>
        Private _Nom As String
        ''' <summary>
        ''' Key of the shared code dictionary; checked for uniqueness in the database on insert.
        ''' </summary>
        Private _CodeApplication As String

        Public Sub New()
            MyBase.New()
        End Sub

        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        <System.Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' Base data first, then name, then code; InternalDeserializeOwnedData reads them back in
        ''' this same order.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            MyBase.InternalSerializeOwnedData(writer, context)
            With writer
                .WriteOptimized(_Nom)
                .WriteOptimized(_CodeApplication)
            End With
        End Sub

        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)
            If reader Is Nothing Then Throw New ArgumentNullException("reader")
            MyBase.InternalDeserializeOwnedData(reader, context)
            With reader
                _Nom = .ReadOptimizedString
                _CodeApplication = .ReadOptimizedString
            End With
        End Sub

        ''' <summary>
        ''' The name is the display text; it stays Nothing until set or loaded.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return _Nom
        End Function

        ''' <summary>
        ''' Key as text, or "N/A" while the application has no database key yet.
        ''' </summary>
        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                If Me.DatabasePrimaryKeyValue IsNot Nothing Then
                    Return Me.DatabasePrimaryKeyValue.ToString
                Else
                    Return "N/A"
                End If
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Application MIROLIA"
            End Get
        End Property

        ''' <summary>
        ''' Checks stop at the first failure: name, then code, then uniqueness. The uniqueness query
        ''' runs only in Insert state, so saving an existing application under its own code is not
        ''' rejected as a duplicate of itself.
        ''' </summary>
        Protected Overrides Sub OnValidating(ByVal e As ValidatingEventArgs)
            If e Is Nothing Then Throw New ArgumentNullException("e")
            MyBase.OnValidating(e)
            If String.IsNullOrEmpty(_Nom) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le nom de l'application est obligatoire !")
                e.Validated = False
            ElseIf String.IsNullOrEmpty(_CodeApplication) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le code de l'application est obligatoire !")
                e.Validated = False
            ElseIf Me.DataState = GallaTor.Objets.Core.DataState.Insert AndAlso LordarenApplication.IdExists(Me) Then
                UserMessage.MessageWarning(Me.WarnTitleUidExists, "Le code '{0}' n'est pas valide car il est déjà utilisé pour une autre application !".ToFormatInvariant(_CodeApplication))
                e.Validated = False
            End If
        End Sub

        ''' <summary>
        ''' When EstUtilise reports attached rows, shows a critical message and returns False
        ''' without calling the base; otherwise the base Delete decides the outcome.
        ''' </summary>
        Public Overrides Function Delete() As Boolean
            If Me.EstUtilise Then
                UserMessage.MessageCritical(Me.WarnTitleSuppressionImpossible, "L'application n°{0} ne peut être supprimée car il y a des éléments rattachés (droits et/ou profils) !".ToFormat(IdApplication))
                Return False
            Else
                Return MyBase.Delete()
            End If
        End Function

        ''' <summary>
        ''' Reads IdApplication as the key; ToString turns a DBNull name or code into an empty
        ''' string, which validation then rejects.
        ''' </summary>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            If dRow Is Nothing Then Throw New ArgumentNullException("dRow")
            Me.SetObjectDatabasePrimaryKeyValue(CInt(dRow("IdApplication")))
            _Nom = dRow("Nom").ToString()
            _CodeApplication = dRow("CodeApplication").ToString()
        End Sub

        Protected Overrides ReadOnly Property ReloadDataRow() As System.Data.DataRow
            Get
                Return LordarenApplication.ReadData(Me.IdApplication)
            End Get
        End Property

        ''' <summary>
        ''' CInt of a Nothing key yields 0 for an unsaved application.
        ''' </summary>
        Public ReadOnly Property IdApplication() As Integer
            Get
                Return CInt(Me.DatabasePrimaryKeyValue)
            End Get
        End Property

        ''' <summary>
        ''' The setters raise the changing and changed notifications only when the value really
        ''' differs; Object.Equals treats two Nothing values as equal, so assigning Nothing over
        ''' Nothing raises nothing.
        ''' </summary>
        Public Property Nom() As String
            Get
                Return _Nom
            End Get
            Set(ByVal Value As String)
                If Not Object.Equals(_Nom, Value) Then
                    Me.OnPropertyChanging("Nom")
                    _Nom = Value
                    Me.OnPropertyChanged("Nom")
                End If
            End Set
        End Property

        Public Property CodeApplication() As String
            Get
                Return _CodeApplication
            End Get
            Set(ByVal Value As String)
                If Not Object.Equals(_CodeApplication, Value) Then
                    Me.OnPropertyChanging("CodeApplication")
                    _CodeApplication = Value
                    Me.OnPropertyChanged("CodeApplication")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Queries the database on every read; the answer is not cached.
        ''' </summary>
        Public ReadOnly Property EstUtilise() As Boolean
            Get
                Return LordarenApplication.IsUsed(Me)
            End Get
        End Property

        '***********************************
        '*** DICTIONNAIRES POUR STATIQUES GETAPPLICATION

        <Serializable()> _
        Private NotInheritable Class LordarenApplicationDictionaryCode
            Inherits Dictionary(Of String, LordarenApplication)

            Private Sub New()
                MyBase.New()
            End Sub

            ''' <summary>
            ''' Indexes every application of queryResult by CodeApplication. queryResult must not be
            ''' Nothing, and two applications sharing a code make Add throw ArgumentException. The
            ''' enumerator is disposed in Finally, just as For Each would do.
            ''' </summary>
            Public Sub New(ByVal queryResult As IEnumerable(Of LordarenApplication))
                Dim cpt As IEnumerator(Of LordarenApplication) = Nothing
                Try
                    cpt = queryResult.GetEnumerator
                    While cpt.MoveNext
                        Me.Add(cpt.Current.CodeApplication, cpt.Current)
                    End While
                Finally
                    If cpt IsNot Nothing Then
                        cpt.Dispose()
                    End If
                End Try
            End Sub

            Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
                MyBase.New(info, context)
            End Sub

            <System.Security.SecurityCritical()> _
            Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
                MyBase.GetObjectData(info, context)
            End Sub

            ''' <summary>
            ''' Builds the code index from a fresh load of all applications.
            ''' </summary>
            Public Shared Function Load() As LordarenApplicationDictionaryCode
                Return New LordarenApplicationDictionaryCode(LordarenApplicationCollection.Load())
            End Function

        End Class

        <Serializable()> _
        Private NotInheritable Class LordarenApplicationDictionaryID
            Inherits Dictionary(Of Integer, LordarenApplication)

            Private Sub New()
                MyBase.New()
            End Sub

            ''' <summary>
            ''' Same construction keyed by IdApplication; a repeated key throws from Add.
            ''' </summary>
            Public Sub New(ByVal queryResult As IEnumerable(Of LordarenApplication))
                Dim cpt As IEnumerator(Of LordarenApplication) = Nothing
                Try
                    cpt = queryResult.GetEnumerator
                    While cpt.MoveNext
                        Me.Add(cpt.Current.IdApplication, cpt.Current)
                    End While
                Finally
                    If cpt IsNot Nothing Then
                        cpt.Dispose()
                    End If
                End Try
            End Sub

            Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
                MyBase.New(info, context)
            End Sub

            <System.Security.SecurityCritical()> _
            Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
                MyBase.GetObjectData(info, context)
            End Sub

            ''' <summary>
            ''' Performs its own collection load, so filling both indexes costs two database reads.
            ''' </summary>
            Public Shared Function Load() As LordarenApplicationDictionaryID
                Return New LordarenApplicationDictionaryID(LordarenApplicationCollection.Load)
            End Function
        End Class

        ''' <summary>
        ''' One shared cache per lookup key, where Nothing means not yet loaded; each is filled
        ''' independently and reflects the database at the time of its own first use.
        ''' </summary>
        Private Shared _DicRefAppliCode As LordarenApplicationDictionaryCode
        Private Shared _DicRefAppliID As LordarenApplicationDictionaryID

        ''' <summary>
        ''' Loads the code index on first access and returns that same instance afterwards.
        ''' </summary>
        Private Shared ReadOnly Property DictionaryCode() As LordarenApplicationDictionaryCode
            Get
                If _DicRefAppliCode Is Nothing Then
                    _DicRefAppliCode = LordarenApplicationDictionaryCode.Load
                End If
                Return _DicRefAppliCode
            End Get
        End Property

        Private Shared ReadOnly Property DictionaryID() As LordarenApplicationDictionaryID
            Get
                If _DicRefAppliID Is Nothing Then
                    _DicRefAppliID = LordarenApplicationDictionaryID.Load
                End If
                Return _DicRefAppliID
            End Get
        End Property

        ''' <summary>
        ''' Lookup in the cached code index, returning Nothing for an unknown code. Keys use the
        ''' dictionary's default ordinal, case-sensitive comparison, and a Nothing code makes
        ''' ContainsKey throw ArgumentNullException.
        ''' </summary>
        Public Shared Function GetApplication(ByVal codeApplication As String) As LordarenApplication
            If Not DictionaryCode.ContainsKey(codeApplication) Then
                Return Nothing
            End If
            Return DictionaryCode(codeApplication)
        End Function

        ''' <summary>
        ''' Same cached lookup by numeric key against the ID index.
        ''' </summary>
        Public Shared Function GetApplication(ByVal idApplication As Integer) As LordarenApplication
            If Not DictionaryID.ContainsKey(idApplication) Then
                Return Nothing
            End If
            Return DictionaryID(idApplication)
        End Function

        Public Shared Function ApplicationExists(ByVal codeApplication As String) As Boolean
            Return DictionaryCode.ContainsKey(codeApplication)
        End Function

        Public Shared Function ApplicationExists(ByVal idApplication As Integer) As Boolean
            Return DictionaryID.ContainsKey(idApplication)
        End Function

        ''' <summary>
        ''' Dropping both caches makes the next lookup reload them from the database, so later
        ''' inserts, renames or deletions become visible.
        ''' </summary>
        Private Shared Sub ResetDictionary()
            _DicRefAppliCode = Nothing
            _DicRefAppliID = Nothing
        End Sub

        ''' <summary>
        ''' Single-row read by key, used to reload this entity.
        ''' </summary>
        Private Shared Function ReadData(ByVal idApplication As Integer) As DataRow
            Return ProgsDataWorker.NewInstance.GetDataRow(CommandType.StoredProcedure, _
                                                          "progs.sp_get_AUTH_APPLICATION", _
                                                          New SqlParameter("@IdApplication", idApplication))
        End Function

        ''' <summary>
        ''' True when the usage procedure returns a count above zero for this application's key;
        ''' Delete consults it through EstUtilise.
        ''' </summary>
        Public Shared Function IsUsed(ByVal app As LordarenApplication) As Boolean
            If app Is Nothing Then Throw New ArgumentNullException("app")
            Return CInt(ProgsDataWorker.NewInstance.ExecuteScalar(CommandType.StoredProcedure, _
                                                                "progs.sp_getused_AUTH_APPLICATION", _
                                                                New SqlParameter("@CdApplication", app.IdApplication))) > 0
        End Function

        ''' <summary>
        ''' Counts stored applications carrying app's code; any result above zero blocks an insert
        ''' in OnValidating.
        ''' </summary>
        Private Shared Function IdExists(ByVal app As LordarenApplication) As Boolean
            If app Is Nothing Then Throw New ArgumentNullException("app")
            Return CInt(ProgsDataWorker.NewInstance.ExecuteScalar(CommandType.StoredProcedure, _
                                                                "progs.sp_getexists_AUTH_APPLICATION", _
                                                                New SqlParameter("@CodeApplication", app.CodeApplication))) > 0
        End Function

    End Class

    <Serializable()> _
    Public NotInheritable Class LordarenApplicationCollection
        Inherits BaseProgsUpdatableDataEntityCollection(Of LordarenApplication)

        Private Sub New()
            MyBase.New()
        End Sub

        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        <System.Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        Public Shared Shadows Function NewInstance() As LordarenApplicationCollection
            Return New LordarenApplicationCollection
        End Function

        Public Shared Shadows Function NewInstance(ByVal queryResult As IEnumerable(Of LordarenApplication)) As LordarenApplicationCollection
            Dim col As LordarenApplicationCollection = LordarenApplicationCollection.NewInstance
            col.InitializeCollection(queryResult)
            Return col
        End Function

        Public Shared Shadows Function Load() As LordarenApplicationCollection
            Return LordarenApplicationCollection.InternalLoad(Nothing)
        End Function

        Public Shared Shadows Function Load(ByVal handler As EventHandler(Of DataProcessingEventArgs)) As LordarenApplicationCollection
            Return LordarenApplicationCollection.InternalLoad(handler)
        End Function

        ''' <summary>
        ''' Attaches events, reads all applications, fills the collection and detaches; a Nothing
        ''' table yields Nothing rather than an empty collection.
        ''' </summary>
        Private Shared Function InternalLoad(ByVal handler As EventHandler(Of DataProcessingEventArgs)) As LordarenApplicationCollection
            'ON RECUPERE LE WORKER
            Dim oWork As ProgsDataWorker = ProgsDataWorker.NewInstance

            'ON CREE UNE OCCURENCE DE LA COLLECTION QUI RECEVRA LES DONNEES
            Dim col As LordarenApplicationCollection = NewInstance()
            ConnectDataProcessingEvents(col, oWork, handler)

            Dim dt As DataTable = oWork.GetDataTable(handler, _
                                                     CommandType.StoredProcedure, _
                                                     "progs.sp_getcol_AUTH_APPLICATION")

            If dt Is Nothing Then
                col = Nothing
            Else
                col.Fill(True, dt)
            End If

            DisconnectDataProcessingEvents(col, oWork, handler)

            Return col

        End Function

    End Class

End Namespace
