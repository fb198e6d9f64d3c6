' Represents an accounting ledger reference row, plus shared caches for fast lookup of ledgers,
' their options for a given date, and their last synchronisation per software code.
' ComptabiliteCollection reads ledger rows in bulk through a stored procedure,
' FillEntityFromDataRow turns each row into an entity, and a lazily built shared dictionary
' indexes them by identifier for GetComptabilite and ComptabiliteExists. Saving a ledger runs one
' stored procedure; on success it drops every shared cache and the shared collection, so the next
' lookup reloads from the database. Options and synchronisation data are loaded on first request
' for each key and kept until a reset.
Imports GallaTor.Data
Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports GallaTor.Printing
Imports GallaTor.SqlServer
Imports GallaTor.UI.Core
Imports Lordaren.ComptaMuse.Data
Imports Lordaren.InterServices.Data
Imports System.Data.Common
Imports Microsoft.Data.SqlClient

Namespace Lordaren.InterServices.Objets

    ''' <summary>
    ''' A ledger entity identified by its code. Equality, hashing and ordering all rely on
    ''' IdComptabilite alone, so two instances with the same code count as equal even when their
    ''' label or dates differ.
    ''' </summary>
    <Serializable()>
    <System.Diagnostics.DebuggerStepThrough()>
    Public NotInheritable Class Comptabilite

        Inherits InterServicesUpdatableDataEntity
        Implements IComparable(Of Comptabilite)

#Region "Membres privés"

        ''' <summary>
        ''' Ledger code, sent to the database as a VarChar of 3, such as "CRA" or "CAB".
        ''' </summary>
        Private _IDComptabilite As String
        Private _Libelle As String
        Private _Groupe As String
        ''' <summary>
        ''' Default Date means unset, and OnValidating rejects it.
        ''' </summary>
        Private _DtDebValidite As Date
        ''' <summary>
        ''' Default Date means there is no end of validity. FillEntityFromDataRow maps a DBNull
        ''' column to this value.
        ''' </summary>
        Private _DtFinValidite As Date

        ''' <summary>
        ''' Holds every ledger keyed by its code, built in one pass from the full collection.
        ''' </summary>
        <Serializable()>
        Private NotInheritable Class ComptabiliteDictionary
            Inherits Dictionary(Of String, Comptabilite)

            Private Sub New()
                ' Constructeur privé pour éviter une initialisation paresseuse qui pourrait conduire
                ' à des vues obsolètes car non rechargées.
            End Sub

            ''' <summary>
            ''' Add throws on a duplicate key, so two rows with the same code make the whole load
            ''' fail instead of one row silently replacing the other.
            ''' </summary>
            Public Sub New(queryResult As IEnumerable(Of Comptabilite))
                For Each item As Comptabilite In queryResult
                    Add(item.IdComptabilite, item)
                Next
            End Sub

            Private Sub New(info As Runtime.Serialization.SerializationInfo,
                            context As Runtime.Serialization.StreamingContext)
                MyBase.New(info, context)
            End Sub

            <Security.SecurityCritical()>
            Public Overrides Sub GetObjectData(info As Runtime.Serialization.SerializationInfo,
                                               context As Runtime.Serialization.StreamingContext)
                MyBase.GetObjectData(info, context)
            End Sub

            ''' <summary>
            ''' Throws when the collection load returns Nothing. The caller's cache therefore stays
            ''' empty, and the next access tries again.
            ''' </summary>
            Public Shared Function Load() As ComptabiliteDictionary
                Dim col As ComptabiliteCollection = ComptabiliteCollection.Load()
                If col Is Nothing Then
                    Throw New InvalidOperationException("Une erreur s'est produite dans le chargement des comptabilités.")
                End If
                Return New ComptabiliteDictionary(col)
            End Function

        End Class

        ''' <summary>
        ''' Caches OptionsComptabilite objects under a "code-date" key from BuildOptionKey. One
        ''' shared instance serves every ledger because the code is part of the key.
        ''' </summary>
        <Serializable()>
        Private NotInheritable Class ComptabiliteOptionsDictionary
            Inherits Dictionary(Of String, OptionsComptabilite)

            Public Sub New()
                ' L'initialisation paresseuse du dictionnaire d'option est ici conforme vu que chaque
                ' objet conserve les données ayant servies à son initialisation et qu'aucune variable de
                ' contexte externe ne peut conduire à des valeurs invalides comme c'est le cas avec les
                ' données du dictionnaire de références.
            End Sub

            Private Sub New(info As Runtime.Serialization.SerializationInfo,
                            context As Runtime.Serialization.StreamingContext)
                MyBase.New(info, context)
            End Sub

            <Security.SecurityCritical()>
            Public Overrides Sub GetObjectData(info As Runtime.Serialization.SerializationInfo,
                                               context As Runtime.Serialization.StreamingContext)
                MyBase.GetObjectData(info, context)
            End Sub

        End Class

        ''' <summary>
        ''' Caches SyncInfo objects under a "code-software" key, so a single shared instance covers
        ''' every ledger and software pair.
        ''' </summary>
        <Serializable()>
        Private NotInheritable Class LastSyncDictionary
            Inherits Dictionary(Of String, SyncInfo)

            Public Sub New()
                ' L'initialisation paresseuse du dictionnaire d'option est ici conforme vu que chaque
                ' objet conserve les données ayant servies à son initialisation et qu'aucune variable de
                ' contexte externe ne peut conduire à des valeurs invalides comme c'est le cas avec les
                ' données du dictionnaire de références.
            End Sub

            Private Sub New(info As Runtime.Serialization.SerializationInfo,
                            context As Runtime.Serialization.StreamingContext)
                MyBase.New(info, context)
            End Sub

            <Security.SecurityCritical()>
            Public Overrides Sub GetObjectData(info As Runtime.Serialization.SerializationInfo,
                                               context As Runtime.Serialization.StreamingContext)
                MyBase.GetObjectData(info, context)
            End Sub

        End Class

        ''' <summary>
        ''' One last-synchronisation record. When nothing was found in the database, both properties
        ''' keep their defaults: the default date and Nothing.
        ''' </summary>
        Private Class SyncInfo

            Public Sub New()
            End Sub

            Public Property DateLastSync As DateTime
            Public Property UserLastSync As String

        End Class

        ''' <summary>
        ''' Shared by all instances. Built on first use by the Dictionary property and cleared by
        ''' ResetDictionaries.
        ''' </summary>
        Private Shared _DicRefComptabilite As ComptabiliteDictionary
        ''' <summary>
        ''' Shared options cache. It is filled one key at a time by GetOptions and cleared by
        ''' ResetDictionaries.
        ''' </summary>
        Private Shared _DicOptions As ComptabiliteOptionsDictionary
        ''' <summary>
        ''' Shared synchronisation cache. It is cleared as a whole by SetLastSync and by
        ''' ResetDictionaries.
        ''' </summary>
        Private Shared _DicLastSync As LastSyncDictionary

#End Region

#Region "Constructeurs"

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Used by the base loading code. The base constructor is expected to fill the fields
        ''' through FillEntityFromDataRow.
        ''' </summary>
        Private Sub New(dRow As DataRow, rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

        Private Sub New(info As Runtime.Serialization.SerializationInfo,
                        context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

        <Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(info As Runtime.Serialization.SerializationInfo,
                                           context As Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region "Sérialisation"

        ''' <summary>
        ''' The base data is written first and the five fields follow in a fixed order.
        ''' InternalDeserializeOwnedData must read them back in exactly the same order and with the
        ''' same types, or every later field is misread.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
            If (writer Is Nothing) Then Throw New ArgumentNullException("writer")
            MyBase.InternalSerializeOwnedData(writer, context)

            With writer
                .WriteOptimized(_IDComptabilite)
                .WriteOptimized(_Libelle)
                .WriteOptimized(_Groupe)
                .WriteOptimized(_DtDebValidite)
                .WriteOptimized(_DtFinValidite)
            End With

        End Sub

        ''' <summary>
        ''' The field order here mirrors InternalSerializeOwnedData. Adding a field means adding it
        ''' at the same position in both methods.
        ''' </summary>
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)
            If (reader Is Nothing) Then Throw New ArgumentNullException("reader")
            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader
                _IDComptabilite = .ReadOptimizedString()
                _Libelle = .ReadOptimizedString()
                _Groupe = .ReadOptimizedString()
                _DtDebValidite = .ReadOptimizedDateTime
                _DtFinValidite = .ReadOptimizedDateTime
            End With

        End Sub

#End Region

#Region "IComparable(Of Comptabilite)"

        ''' <summary>
        ''' Uses an ordinal comparison of the codes, so "CAB" &lt; "CAI" &lt; "CAR" &lt; "CRA". The
        ''' comparison is case-sensitive, and a Nothing argument throws instead of sorting first.
        ''' </summary>
        Public Function CompareTo(other As Comptabilite) As Integer Implements IComparable(Of Comptabilite).CompareTo

            If other Is Nothing Then Throw New ArgumentNullException("other")
            Return String.Compare(_IDComptabilite, other.IdComptabilite, StringComparison.Ordinal)

        End Function

#End Region

#Region "Egalité"

        ''' <summary>
        ''' Compares only the codes, matching GetHashCode so that entities behave consistently as
        ''' keys in dictionaries and sets.
        ''' </summary>
        Public Overloads Overrides Function Equals(obj As Object) As Boolean

            Dim other As Comptabilite = TryCast(obj, Comptabilite)
            Return other IsNot Nothing AndAlso Me.IdComptabilite = other.IdComptabilite

        End Function

        ''' <summary>
        ''' Hashes only the code, the same key that Equals compares.
        ''' </summary>
        Public Overrides Function GetHashCode() As Integer
            Return Me.IdComptabilite.GetHashCode()
        End Function

#End Region

#Region "ToString"

        ''' <summary>
        ''' Returns the label, so a bound list or a message shows the ledger's description rather
        ''' than the type name.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return _Libelle
        End Function


#End Region

#Region "Validation et sauvegarde en base de données"

        Public Overrides ReadOnly Property IdentiteEntiteMetier As String
            Get
                Return _IDComptabilite
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier As String
            Get
                Return "Comptabilité"
            End Get
        End Property

        ''' <summary>
        ''' Checks run in order and stop at the first failure, so the user sees one warning at a
        ''' time. The code and the label must be non-Nothing; an empty string passes these checks.
        ''' </summary>
        Protected Overrides Sub OnValidating(e As ValidatingEventArgs)
            If (e Is Nothing) Then Throw New ArgumentNullException("e")
            MyBase.OnValidating(e)

            If _IDComptabilite Is Nothing Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, _
                                           "L'identifiant unique de la comptabilité est obligatoire !")
                e.Validated = False
                Exit Sub
            End If

            If _Libelle Is Nothing Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, _
                                           "Le libellé décrivant la comptabilité est obligatoire !")
                e.Validated = False
                Exit Sub
            End If

            ' In VB, comparing a Date to Nothing tests for the default Date, which is how an unset
            ' start date is detected.
            If _DtDebValidite = Nothing Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, _
                                           "La date de début de validité de la comptabilité est obligatoire !")
                e.Validated = False
                Exit Sub
            End If

            ' The end date is optional, but when present it must be strictly later than the start.
            ' An end equal to the start, for example both at midnight of the same day, is
            ' rejected.
            If _DtFinValidite <> Nothing AndAlso
               _DtFinValidite <= _DtDebValidite Then
                UserMessage.MessageWarning(WarnTitleSaisieIncoherente,
                                           "La date de fin de validité de la comptabilité doit être supérieure à la date de début de validité !")
                e.Validated = False
                Exit Sub
            End If

        End Sub

        ''' <summary>
        ''' Sends the mode character chosen by the caller together with every field to one stored
        ''' procedure, which handles the write for that mode. ProcessEntityWithUpdateResults decides
        ''' whether the write succeeded.
        ''' </summary>
        Protected Overrides Function InternalSaveEntityToDatabase(mode As String) As Boolean

            Dim paramMode As New SqlParameter("@MODE", SqlDbType.Char, 1)
            Dim paramIdComptabilite As New SqlParameter("@IdComptabilite", SqlDbType.VarChar, 3)
            Dim paramLibelle As New SqlParameter("@Libelle", SqlDbType.VarChar, 100)
            Dim paramGroupe As New SqlParameter("@Groupe", SqlDbType.VarChar, 4)
            Dim paramDtDebValidite As New SqlParameter("@DtDebValidite", SqlDbType.DateTime)
            Dim paramDtFinValidite As New SqlParameter("@DtFinValidite", SqlDbType.DateTime)

            paramMode.Value = FillParameter(mode)
            paramIdComptabilite.Value = FillParameter(Me.IdComptabilite)
            paramLibelle.Value = FillParameter(Me.Libelle)
            paramGroupe.Value = FillParameter(Me.Groupe)
            paramDtDebValidite.Value = FillParameter(Me.DateDebutValidite)
            paramDtFinValidite.Value = FillParameter(Me.DateFinValidite)

            Const commandText As String = "dbo.Action_REF_COMPTABILITE"

            Dim result As QueryResult = Me.ExecuteNonQuery(CommandType.StoredProcedure, commandText, paramMode,
                                                              paramIdComptabilite, paramLibelle, paramGroupe,
                                                              paramDtDebValidite, paramDtFinValidite)
            'Mise à jour de la description serveur
            Dim retValue As Boolean = Me.ProcessEntityWithUpdateResults(result)

            ' After a successful save, every cached view of the ledgers is discarded. Without this
            ' step, GetComptabilite and GetComptabiliteCollection would keep returning the data
            ' from before the save.
            If retValue Then
                ResetDictionaries()
                ComptabiliteCollection.ResetCollection()
            End If

            Return retValue

        End Function

#End Region

        ''' <summary>
        ''' Code and label are always read. Group and dates are read only when the result set has a
        ''' DtDebValidite column. Otherwise those fields keep their current values, which lets a
        ''' narrower query still fill an entity.
        ''' </summary>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, rowPosition As Integer)
            If dRow Is Nothing Then Throw New ArgumentNullException("dRow")

            _IDComptabilite = dRow("IdComptabilite").ToString
            _Libelle = dRow("Libelle").ToString
            If dRow.Table.Columns.Contains("DtDebValidite") Then
                _Groupe = dRow("Groupe").ToString
                _DtDebValidite = CType(dRow("DtDebValidite"), DateTime)
                ' A NULL end date becomes the default Date, which the rest of the class treats as
                ' "no end of validity".
                _DtFinValidite = If(Not dRow.IsNull("DtFinValidite"), CType(dRow("DtFinValidite"), DateTime), Nothing)
            End If
        End Sub

        ''' <summary>
        ''' Reloads this entity by reading its single row again through its code.
        ''' </summary>
        Protected Overrides ReadOnly Property ReloadDataRow As DataRow
            Get
                Return ReadData(Me.IdComptabilite)
            End Get
        End Property

        ''' <summary>
        ''' The code is the entity's identity and the cache key, so it may only change while the
        ''' entity is new. In any other state, the setter shows a message and leaves the value
        ''' unchanged.
        ''' </summary>
        Public Property IdComptabilite As String
            Get
                Return _IDComptabilite
            End Get
            Set(ByVal value As String)
                If Me.DataState <> GallaTor.Objets.Core.DataState.Added Then
                    UserMessage.MessageCritical("Identifant unique non modifiable",
                                                "L'identifiant unique <IdComptabilite> n'est modifiable qu'en statut <Added>.")
                    Exit Property
                End If

                ' Skips the change notifications when the value is the same, so the entity is not
                ' marked as modified for nothing. The other setters follow the same pattern.
                If Object.Equals(_IDComptabilite, value) Then Exit Property
                Me.OnPropertyChanging("IdComptabilite")
                _IDComptabilite = value
                Me.OnPropertyChanged("IdComptabilite")
            End Set
        End Property

        Public Property Libelle As String
            Get
                Return _Libelle
            End Get
            Set(ByVal value As String)
                If Object.Equals(_Libelle, value) Then Exit Property
                Me.OnPropertyChanging("Libelle")
                _Libelle = value
                Me.OnPropertyChanged("Libelle")
            End Set
        End Property

        Public Property Groupe As String
            Get
                Return _Groupe
            End Get
            Set(ByVal value As String)
                If Object.Equals(_Groupe, value) Then Exit Property
                Me.OnPropertyChanging("Groupe")
                _Groupe = value
                Me.OnPropertyChanged("Groupe")
            End Set
        End Property

        ''' <summary>
        ''' True only when Groupe is exactly "CAAL", case included. A Groupe of Nothing gives False.
        ''' </summary>
        Public ReadOnly Property EstComptabiliteCAQuarelia As Boolean
            Get
                If Me.Groupe = "CAAL" Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        Public Property DateDebutValidite As Date
            Get
                Return _DtDebValidite
            End Get
            Set(ByVal value As Date)
                If Object.Equals(_DtDebValidite, value) Then Exit Property
                Me.OnPropertyChanging("DateDebutValidite")
                _DtDebValidite = value
                Me.OnPropertyChanged("DateDebutValidite")
            End Set
        End Property

        Public Property DateFinValidite As Date
            Get
                Return _DtFinValidite
            End Get
            Set(ByVal value As Date)
                If Object.Equals(_DtFinValidite, value) Then Exit Property
                Me.OnPropertyChanging("DateFinValidite")
                _DtFinValidite = value
                Me.OnPropertyChanged("DateFinValidite")
            End Set
        End Property

        ''' <summary>
        ''' Retourne le code de la base Sage Muse correspondant à la comptabilité.
        ''' </summary>
        Public ReadOnly Property TypeBaseMuse As TypeComptaMuse
            Get
                ' Unknown codes fall through to NonDefini. This mapping is the reverse of
                ' GetComptabilite(TypeComptaMuse) for the non-archive values.
                Select Case Me.IdComptabilite
                    Case "CRA"
                        Return TypeComptaMuse.Cra

                    Case "CAB"
                        Return TypeComptaMuse.CA67

                    Case "CAR"
                        Return TypeComptaMuse.Cara

                    Case "CAI"
                        Return TypeComptaMuse.Caia

                End Select

                Return TypeComptaMuse.NonDefini

            End Get
        End Property

        ''' <summary>
        ''' Returns the cached options for this ledger and date, loading and caching them on a miss.
        ''' A failed load throws and caches nothing, so a later call retries.
        ''' </summary>
        Public Function GetOptions(dt As DateTime) As OptionsComptabilite
            Dim options As OptionsComptabilite = Nothing
            Dim key As String = BuildOptionKey(dt)

            If OptionsDictionary.TryGetValue(key, options) Then
                Return options
            Else
                Dim ParamCol As ComptabiliteParamCollection = ComptabiliteParamCollection.Load(Me, dt)
                If ParamCol Is Nothing Then
                    Throw New InvalidOperationException("Une erreur s'est produite dans le chargement des options de la comptabilité '{0}'.".ToFormatInvariant(IdComptabilite))
                End If

                options = New OptionsComptabilite(ParamCol)
                OptionsDictionary.Add(key, options)
                Return options
            End If
        End Function

        ''' <summary>
        ''' Combines the code and the date formatted with the pattern ddMMyyyy. For ledger CRA on
        ''' the 5th of March, the key ends in 0503 followed by the year. The pattern has no time
        ''' part, so calls at different times on the same day share one entry.
        ''' </summary>
        Private Function BuildOptionKey(dt As DateTime) As String
            Return "{0}-{1}".ToFormatInvariant(IdComptabilite, dt.ToCustomString("ddMMyyyy"))
        End Function

        ''' <summary>
        ''' Records the last synchronisation of this ledger with the given software. All three
        ''' arguments are required; a default Date counts as missing.
        ''' </summary>
        Public Sub SetLastSync(ByVal cdLogiciel As String, ByVal dt As Date, ByVal user As String)

            If String.IsNullOrEmpty(cdLogiciel) Then Throw New ArgumentNullException("cdLogiciel")
            If dt = Nothing Then Throw New ArgumentNullException("dt")
            If String.IsNullOrEmpty(user) Then Throw New ArgumentNullException("user")

            Dim paramIdComptabilite As SqlParameter = New SqlParameter("@CdComptabilite", SqlDbType.VarChar, 3)
            Dim paramCdLogiciel As SqlParameter = New SqlParameter("@CdLogiciel", SqlDbType.VarChar, 4)
            Dim paramDtLastSync As SqlParameter = New SqlParameter("@DtLastSync", SqlDbType.DateTime)
            Dim paramUserLastSync As SqlParameter = New SqlParameter("@UserLastSync", SqlDbType.VarChar, 50)

            paramIdComptabilite.Value = FillParameter(Me.IdComptabilite)
            paramCdLogiciel.Value = FillParameter(cdLogiciel)
            paramDtLastSync.Value = FillParameter(dt)
            paramUserLastSync.Value = FillParameter(user)

            Const commandText As String = "dbo.Update_REF_COMPTABILITE_SYNC"

            Dim result As QueryResult = Me.ExecuteNonQuery(CommandType.StoredProcedure, commandText,
                                                           paramIdComptabilite, paramCdLogiciel,
                                                           paramDtLastSync, paramUserLastSync)
            'Mise à jour de la description serveur
            If Not Me.ProcessEntityWithUpdateResults(result) Then
                Throw New InvalidOperationException("Une erreur s'est produite dans l'enregistrement des informations de synchronisation avec le logiciel '{1}' pour la comptabilité '{0}'".ToFormatInvariant(IdComptabilite, cdLogiciel))
            Else
                _DicLastSync = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Returns the default date when no synchronisation was ever recorded for this pair.
        ''' </summary>
        Public Function GetLastSyncDate(ByVal cdLogiciel As String) As DateTime
            Return LoadLastSync(cdLogiciel).DateLastSync
        End Function

        ''' <summary>
        ''' Returns Nothing when no synchronisation was ever recorded for this pair.
        ''' </summary>
        Public Function GetLastSyncUser(ByVal cdLogiciel As String) As String
            Return LoadLastSync(cdLogiciel).UserLastSync
        End Function

        ''' <summary>
        ''' Each software code of each ledger is looked up once and the result, even an empty one, stays cached
        ''' until SetLastSync or ResetDictionaries clears the whole last-sync cache.
        ''' </summary>
        Private Function LoadLastSync(ByVal cdLogiciel As String) As SyncInfo
            ' The cache is created lazily because SetLastSync and ResetDictionaries set it back to
            ' Nothing.
            If _DicLastSync Is Nothing Then
                _DicLastSync = New LastSyncDictionary
            End If

            Dim sync As SyncInfo = Nothing
            ' The key pairs the ledger code with the software code, for example "CRA-" followed by
            ' the software code.
            Dim key As String = "{0}-{1}".ToFormatInvariant(IdComptabilite, cdLogiciel)

            If _DicLastSync.TryGetValue(key, sync) Then
                Return sync
            Else
                Dim paramIdComptabilite As SqlParameter = New SqlParameter("@CdComptabilite", Me.IdComptabilite)
                Dim paramCdLogiciel As SqlParameter = New SqlParameter("@CdLogiciel", cdLogiciel)

                Const commandText As String = "dbo.sp_get_REF_COMPTABILITE_SYNC"
                Dim dRow As DataRow = InterServicesDataWorker.NewInstance.GetDataRow(CommandType.StoredProcedure, commandText,
                                                                                             paramIdComptabilite, paramCdLogiciel)
                ' When no row comes back, a record with default values is cached, so a pair that
                ' was never synchronised does not query the database again.
                If dRow Is Nothing Then
                    sync = New SyncInfo
                Else
                    sync = New SyncInfo With {
                    .DateLastSync = CDate(dRow("DtLastSync")),
                    .UserLastSync = dRow("UserLastSync").ToString}
                End If

                _DicLastSync.Add(key, sync)

                Return sync
            End If


        End Function

        Private Shared Function ReadData(idComptabilite As String) As DataRow

            Const commandText As String = "dbo.sp_get_REF_Comptabilite"

            Dim pIdComptabilite As SqlParameter = New SqlParameter("@IdComptabilite", idComptabilite)

            Return _
                InterServicesDataWorker.NewInstance.GetDataRow(CommandType.StoredProcedure, commandText, pIdComptabilite)

        End Function

        ''' <summary>
        ''' Loads all ledgers on first access. When the load throws, the field stays Nothing and the
        ''' next access tries again.
        ''' </summary>
        Private Shared ReadOnly Property Dictionary As ComptabiliteDictionary
            Get
                If _DicRefComptabilite Is Nothing Then
                    _DicRefComptabilite = ComptabiliteDictionary.Load()
                End If
                Return _DicRefComptabilite
            End Get
        End Property

        Private Shared ReadOnly Property OptionsDictionary As ComptabiliteOptionsDictionary
            Get
                If _DicOptions Is Nothing Then
                    _DicOptions = New ComptabiliteOptionsDictionary
                End If

                Return _DicOptions
            End Get
        End Property

        ''' <summary>
        ''' Returns Nothing for an unknown code. A Nothing code makes the dictionary lookup throw.
        ''' </summary>
        Public Shared Function GetComptabilite(codeComptabilite As String) As Comptabilite
            Dim compta As Comptabilite = Nothing

            If Dictionary.TryGetValue(codeComptabilite, compta) Then
                Return compta
            Else
                Return Nothing
            End If

        End Function

        ''' <summary>
        ''' Each archive variant maps to the same ledger as its live counterpart. NonDefini,
        ''' ModeManuel and any other value have no ledger and return Nothing.
        ''' </summary>
        Public Shared Function GetComptabilite(typeCompta As TypeComptaMuse) As Comptabilite
            Select Case typeCompta
                Case TypeComptaMuse.CA67, TypeComptaMuse.CA67Archive
                    Return GetComptabilite("CAB")

                Case TypeComptaMuse.Cra, TypeComptaMuse.CraArchive
                    Return GetComptabilite("CRA")

                Case TypeComptaMuse.Cara, TypeComptaMuse.CaraArchive
                    Return GetComptabilite("CAR")

                Case TypeComptaMuse.Caia, TypeComptaMuse.CaiaArchive
                    Return GetComptabilite("CAI")

                Case TypeComptaMuse.NonDefini, TypeComptaMuse.ModeManuel
                    Return Nothing

                Case Else
                    Return Nothing

            End Select

        End Function

        ''' <summary>
        ''' Triggers the full ledger load on first use, like GetComptabilite.
        ''' </summary>
        Public Shared Function ComptabiliteExists(codeComptabilite As String) As Boolean
            Return Dictionary.ContainsKey(codeComptabilite)
        End Function

        ''' <summary>
        ''' Clears all three shared caches together. Each one is rebuilt independently on its next
        ''' access.
        ''' </summary>
        Public Overloads Shared Sub ResetDictionaries()
            _DicRefComptabilite = Nothing
            _DicOptions = Nothing
            _DicLastSync = Nothing
        End Sub

#Region "Opérateurs"

        ''' <summary>
        ''' Equality and ordering operators delegate to Equals and CompareTo, so they too compare
        ''' only the codes.
        ''' </summary>
        Public Shared Operator =(obj1 As Comptabilite, obj2 As Comptabilite) As Boolean
            If obj1 Is Nothing Then Return False
            Return obj1.Equals(obj2)
        End Operator

        Public Shared Operator <>(obj1 As Comptabilite, obj2 As Comptabilite) As Boolean
            If obj1 Is Nothing Then Return True
            Return Not obj1.Equals(obj2)
        End Operator

        Public Shared Operator <(obj1 As Comptabilite, obj2 As Comptabilite) As Boolean
            If obj1 Is Nothing Then Return True
            Return obj1.CompareTo(obj2) < 0
        End Operator

        Public Shared Operator >(obj1 As Comptabilite, obj2 As Comptabilite) As Boolean
            If obj1 Is Nothing Then Return False
            Return (obj1.CompareTo(obj2) > 0)
        End Operator

        Public Shared Operator <=(obj1 As Comptabilite, obj2 As Comptabilite) As Boolean
            If obj1 Is Nothing Then Return True
            Return obj1.CompareTo(obj2) <= 0
        End Operator

        Public Shared Operator >=(obj1 As Comptabilite, obj2 As Comptabilite) As Boolean
            If obj1 Is Nothing Then Return obj2 Is Nothing
            Return (obj1.CompareTo(obj2) >= 0)
        End Operator

#End Region

    End Class

    ''' <summary>
    ''' A typed collection of ledgers. Each loader returns a fresh instance, and
    ''' GetComptabiliteCollection keeps one shared instance until Comptabilite clears it after a
    ''' save.
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class ComptabiliteCollection
        Inherits BaseInterServicesUpdatableDataEntityCollection(Of Comptabilite)

#Region "Membres privés"

        ''' <summary>
        ''' Shared cached collection. It is cleared by ResetCollection after a successful ledger
        ''' save.
        ''' </summary>
        Private Shared _ColComptabilite As ComptabiliteCollection

#End Region

#Region "Constructeurs"

        Private Sub New()
        End Sub

        Private Sub New(info As Runtime.Serialization.SerializationInfo,
                        context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

        <Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(info As Runtime.Serialization.SerializationInfo,
                                           context As Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region "Alimentation"

        Public Overloads Shared Function NewInstance() As ComptabiliteCollection
            Return New ComptabiliteCollection
        End Function

        ''' <summary>
        ''' Builds a collection from entities already in memory, without a database round trip.
        ''' </summary>
        Public Overloads Shared Function NewInstance(ByVal queryResult As IEnumerable(Of Comptabilite)) As ComptabiliteCollection
            Dim retInstance As ComptabiliteCollection = NewInstance()
            retInstance.InitializeCollection(queryResult)

            Return retInstance
        End Function

        Public Overloads Shared Function Load() As ComptabiliteCollection
            Return InternalLoad(Nothing)
        End Function

        Public Overloads Shared Function Load(ByVal handler As EventHandler(Of DataProcessingEventArgs)) As ComptabiliteCollection
            Return InternalLoad(handler)
        End Function

        Public Overloads Shared Function Load(ByVal groupe As String) As ComptabiliteCollection
            Return InternalLoad(Nothing, groupe)
        End Function

        Public Overloads Shared Function Load(ByVal handler As EventHandler(Of DataProcessingEventArgs), ByVal groupe As String) As ComptabiliteCollection
            Return InternalLoad(handler, groupe)
        End Function

        ''' <summary>
        ''' Loads every ledger. The optional handler is attached to the data worker's processing
        ''' events for the duration of the load and detached afterwards. When the worker returns no
        ''' table, the result is Nothing instead of an empty collection.
        ''' </summary>
        Private Overloads Shared Function InternalLoad(ByVal handler As EventHandler(Of DataProcessingEventArgs)) As ComptabiliteCollection

            Dim localDataWorker As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
            Dim retInstance As ComptabiliteCollection = NewInstance()

            ConnectDataProcessingEvents(retInstance, localDataWorker, handler)

            ' Mise en place de la commande
            Const commandText As String = "dbo.sp_getcol_REF_COMPTABILITE"

            ' Chargement de la collection
            Dim dTable As DataTable = localDataWorker.GetDataTable(handler, CommandType.StoredProcedure,
                                                                   commandText)

            If dTable Is Nothing Then
                retInstance = Nothing
            Else
                retInstance.Fill(True, dTable)
            End If

            DisconnectDataProcessingEvents(retInstance, localDataWorker, handler)

            Return retInstance

        End Function

        ''' <summary>
        ''' Same flow as the unfiltered load, except that the stored procedure receives the group as
        ''' a parameter and returns only the ledgers of that group.
        ''' </summary>
        Private Overloads Shared Function InternalLoad(ByVal handler As EventHandler(Of DataProcessingEventArgs), ByVal groupe As String) As ComptabiliteCollection

            Dim localDataWorker As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
            Dim retInstance As ComptabiliteCollection = NewInstance()

            ConnectDataProcessingEvents(retInstance, localDataWorker, handler)

            ' Mise en place de la commande
            Const commandText As String = "dbo.sp_getcol_REF_COMPTABILITE_Groupe"
            Dim paramGroupe As SqlParameter
            paramGroupe = New SqlParameter("@Groupe", groupe)

            ' Chargement de la collection
            Dim dTable As DataTable = localDataWorker.GetDataTable(handler, CommandType.StoredProcedure,
                                                                   commandText, paramGroupe)

            If dTable Is Nothing Then
                retInstance = Nothing
            Else
                retInstance.Fill(True, dTable)
            End If

            DisconnectDataProcessingEvents(retInstance, localDataWorker, handler)

            Return retInstance

        End Function

#End Region

        ''' <summary>
        ''' Loads once and then reuses the same instance. When a load returns Nothing, the field
        ''' stays Nothing, so the next call loads again.
        ''' </summary>
        Public Shared Function GetComptabiliteCollection() As ComptabiliteCollection
            If _ColComptabilite Is Nothing Then
                _ColComptabilite = Load()
            End If
            Return _ColComptabilite
        End Function

        ''' <summary>
        ''' Friend so that Comptabilite can drop this cache after a save while outside callers
        ''' cannot.
        ''' </summary>
        Friend Overloads Shared Sub ResetCollection()
            _ColComptabilite = Nothing
        End Sub

    End Class

End Namespace
