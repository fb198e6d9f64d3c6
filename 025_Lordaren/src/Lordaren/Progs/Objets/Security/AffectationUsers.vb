' Represents one assignment of a profile to a registered user, holding only the two integer codes
' plus a database key, and persists it through stored procedures. An assignment is built in one of
' three ways: from a user and a profile, from a data row read by key, or by deserialization. The
' fast-serialization overrides write and read the two codes in the same order after the base data.
' Read-only properties resolve the codes to live user and profile objects on every access and fall
' back to empty values when a code is unknown. The companion collection loads every assignment, or
' those of one user or one profile, by filling itself from a stored-procedure table while
' data-processing events are wired to the caller's handler.
Imports System.Runtime.Serialization
Imports GallaTor.Objets.Core
Imports GallaTor.Data
Imports System.Collections.Generic
Imports Lordaren.Progs.Data
Imports System.Data
Imports GallaTor.UI.Core
Imports Microsoft.Data.SqlClient
Imports GallaTor.FastSerializer

Imports Lordaren.Progs.Objets.Structures.Personne
Imports Lordaren.Progs.Objets.Structures.Globalization
Imports GallaTor.Extensions

Namespace Lordaren.Progs.Objets.Security
    <Serializable()> _
    Public NotInheritable Class AffectationUsers
        Inherits ProgsUpdatableDataEntity
        Implements ICopyable(Of AffectationUsers)

        ''' <summary>
        ''' Code of the assigned user; validation treats 0 as not set and rejects it.
        ''' </summary>
        Private _CdUser As Integer
        ''' <summary>
        ''' Code of the assigned profile; 0 is likewise treated as missing by validation.
        ''' </summary>
        Private _CdProfil As Integer

        ''' <summary>
        ''' Builds an unsaved assignment by copying IdUser and IdProfil as plain integers, so the
        ''' object keeps no reference to user or prof; a null argument throws before any field is
        ''' set.
        ''' </summary>
        Public Sub New(ByVal user As RegisteredUser, ByVal prof As Profil)
            If user Is Nothing Then Throw New ArgumentNullException("user")
            If prof Is Nothing Then Throw New ArgumentNullException("prof")
            _CdUser = user.IdUser
            _CdProfil = prof.IdProfil
        End Sub

        ''' <summary>
        ''' Row-based constructor handing the row and its position to the base; Load passes position
        ''' 1 for its single-row result.
        ''' </summary>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

        ''' <summary>
        ''' Deserialization constructor; field restoration is left to the base class.
        ''' </summary>
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        <System.Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' Writes the base data first, then the user code, then the profile code;
        ''' InternalDeserializeOwnedData must read them in exactly this order, or the two codes
        ''' would come back swapped or the stream would be misread.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            MyBase.InternalSerializeOwnedData(writer, context)
            With writer
                .WriteOptimized(_CdUser)
                .WriteOptimized(_CdProfil)
            End With
        End Sub

        ''' <summary>
        ''' Mirror of the serializer: base data, then _CdUser, then _CdProfil, each read as an
        ''' optimized Int32.
        ''' </summary>
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)
            If reader Is Nothing Then Throw New ArgumentNullException("reader")
            MyBase.InternalDeserializeOwnedData(reader, context)
            With reader
                _CdUser = .ReadOptimizedInt32()
                _CdProfil = .ReadOptimizedInt32()
            End With
        End Sub

        ''' <summary>
        ''' Typed copy for ICopyable; the base CopyCore produces the copy and the cast expects it to
        ''' be an AffectationUsers.
        ''' </summary>
        Public Overloads Function Copy() As AffectationUsers Implements ICopyable(Of AffectationUsers).Copy
            Return DirectCast(CopyCore(), AffectationUsers)
        End Function

        ''' <summary>
        ''' Identifies the assignment by its key as text, for example "42"; while no key has been
        ''' set yet it returns "N/A".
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
                Return "Affectation de profil"
            End Get
        End Property

        ''' <summary>
        ''' Runs the base checks, then stops at the first failing rule in this order: user code
        ''' present, user known, profile code present, profile known. Example: with _CdUser = 0 and
        ''' _CdProfil = 0, only the missing-user warning is shown and Validated becomes False; the
        ''' profile checks are never reached. Failures are reported through warnings rather than
        ''' exceptions.
        ''' </summary>
        Protected Overrides Sub OnValidating(ByVal e As GallaTor.Objets.Core.ValidatingEventArgs)
            If e Is Nothing Then Throw New ArgumentNullException("e")
            MyBase.OnValidating(e)
            If _CdUser = 0 Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "L'utilisateur affecté est obligatoire !")
                e.Validated = False
            ElseIf Not RegisteredUser.UserExists(_CdUser) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "Le code utilisateur <{0}> est inconnu !", _CdUser)
                e.Validated = False
            ElseIf _CdProfil = 0 Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le profil affecté est obligatoire !")
                e.Validated = False
            ElseIf Not Profil.ProfilExists(_CdProfil) Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "Le code profil <{0}> est inconnu !", _CdProfil)
                e.Validated = False
            End If
        End Sub

        ''' <summary>
        ''' Maps a row of the AUTH_USERPROFILS procedures: IdUserProfil becomes the entity key,
        ''' CdUser and CdProfil fill the codes. DirectCast requires the two code columns to hold
        ''' boxed Integer values, so a DBNull or another numeric type there throws
        ''' InvalidCastException.
        ''' </summary>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            If dRow Is Nothing Then Throw New ArgumentNullException("dRow")
            Me.SetObjectDatabasePrimaryKeyValue(CInt(dRow("IdUserProfil")))
            _CdUser = DirectCast(dRow("CdUser"), Integer)
            _CdProfil = DirectCast(dRow("CdProfil"), Integer)
        End Sub

        ''' <summary>
        ''' Enregistrement par progs.Action_AUTH_USERPROFILS ; une insertion relit l'IdUserProfil créé.
        ''' </summary>
        Protected Overrides Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean
            ' The key parameter is InputOutput: on insert it goes out as DBNull and the procedure
            ' writes the new identifier into it; in other modes it carries the current key.
            Dim pIdUserProfil As New SqlParameter("@IdUserProfil", SqlDbType.Int) With {.Direction = ParameterDirection.InputOutput, .Value = If(mode = ModeInsert, DBNull.Value, FillParameter(IdUserProfil))}
            ' The raw ExecuteNonQuery result goes through ProcessEntityWithUpdateResults, which
            ' produces the Boolean outcome returned below.
            Dim ok As Boolean = ProcessEntityWithUpdateResults(ExecuteNonQuery(CommandType.StoredProcedure, "progs.Action_AUTH_USERPROFILS",
                New SqlParameter("@MODE", SqlDbType.Char, 1) With {.Value = FillParameter(mode)},
                pIdUserProfil,
                New SqlParameter("@CdUser", SqlDbType.Int) With {.Value = FillParameter(_CdUser)},
                New SqlParameter("@CdProfil", SqlDbType.Int) With {.Value = FillParameter(_CdProfil)}))
            ' Only a successful insert adopts the identifier written back into pIdUserProfil; for
            ' other modes the key already held is left untouched.
            If ok AndAlso mode = ModeInsert Then Me.SetObjectDatabasePrimaryKeyValue(CInt(pIdUserProfil.Value))
            Return ok
        End Function

        ''' <summary>
        ''' Re-reads this assignment's row by its current key so the base class can refresh from it.
        ''' </summary>
        Protected Overrides ReadOnly Property ReloadDataRow() As System.Data.DataRow
            Get
                Return AffectationUsers.ReadData(Me.IdUserProfil)
            End Get
        End Property

        ''' <summary>
        ''' Entity key as Integer; CInt of Nothing yields 0, so an unsaved assignment reports 0.
        ''' </summary>
        Public ReadOnly Property IdUserProfil() As Integer
            Get
                Return CInt(Me.DatabasePrimaryKeyValue)
            End Get
        End Property

        ''' <summary>
        ''' Resolves _CdUser through the RegisteredUser lookups on every access and returns Nothing
        ''' when the code is not known there; nothing is cached on this object.
        ''' </summary>
        Public ReadOnly Property Utilisateur() As RegisteredUser
            Get
                If Not RegisteredUser.UserExists(_CdUser) Then
                    Return Nothing
                Else
                    Return RegisteredUser.GetUser(_CdUser)
                End If
            End Get
        End Property

        Public ReadOnly Property CodeUtilisateur() As Integer
            Get
                Return _CdUser
            End Get
        End Property

        ''' <summary>
        ''' Each user-derived property below calls Utilisateur twice, so one read performs the
        ''' existence check and lookup twice; when the user cannot be resolved they return an empty
        ''' string, or False for the active flag.
        ''' </summary>
        Public ReadOnly Property NomUtilisateur() As String
            Get
                If Me.Utilisateur IsNot Nothing Then
                    Return Me.Utilisateur.NomCourt
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public ReadOnly Property UtilisateurActive() As Boolean
            Get
                If Me.Utilisateur IsNot Nothing Then
                    Return Me.Utilisateur.Active
                Else
                    Return False
                End If
            End Get
        End Property

        Public ReadOnly Property UtilisateurNom() As String
            Get
                If Me.Utilisateur IsNot Nothing Then
                    Return Me.Utilisateur.Nom
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public ReadOnly Property UtilisateurPrenom() As String
            Get
                If Me.Utilisateur IsNot Nothing Then
                    Return Me.Utilisateur.Prenom
                Else
                    Return String.Empty
                End If
            End Get
        End Property


        Public ReadOnly Property UtilisateurWindowsIdentity() As String
            Get
                If Me.Utilisateur IsNot Nothing Then
                    Return Me.Utilisateur.WindowsIdentity
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        ''' <summary>
        ''' Same pattern as Utilisateur for the profile: looked up afresh from _CdProfil each time
        ''' and Nothing when the code is unknown, in which case the profile text properties below
        ''' return an empty string.
        ''' </summary>
        Public ReadOnly Property Profil() As Profil
            Get
                If Not Profil.ProfilExists(_CdProfil) Then
                    Return Nothing
                Else
                    Return Profil.GetProfil(_CdProfil)
                End If
            End Get
        End Property

        Public ReadOnly Property CodeProfil() As Integer
            Get
                Return _CdProfil
            End Get
        End Property

        Public ReadOnly Property NomProfil() As String
            Get
                If Me.Profil IsNot Nothing Then
                    Return Me.Profil.NomProfil
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public ReadOnly Property DescriptionProfil() As String
            Get
                If Me.Profil IsNot Nothing Then
                    Return Me.Profil.Description
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public ReadOnly Property NomApplicationProfil() As String
            Get
                If Me.Profil IsNot Nothing Then
                    Return Me.Profil.NomApplication
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        ''' <summary>
        ''' Friend setter that replaces the user code directly, without raising property-change
        ''' notifications; the new value is only checked at the next validation.
        ''' </summary>
        Friend Sub MajCodeUser(ByVal cdUser As Integer)
            _CdUser = cdUser
        End Sub

        ''' <summary>
        ''' Profile counterpart of MajCodeUser; the new code is likewise checked only when
        ''' validation runs.
        ''' </summary>
        Friend Sub MajCodeProfil(ByVal cdProfil As Integer)
            _CdProfil = cdProfil
        End Sub

        ''' <summary>
        ''' Fetches the single row for one assignment key; shared by Load and ReloadDataRow.
        ''' </summary>
        Private Shared Function ReadData(ByVal idUserProfil As Integer) As DataRow
            Return ProgsDataWorker.NewInstance.GetDataRow(CommandType.StoredProcedure, _
                                                          "progs.sp_get_AUTH_USERPROFILS", _
                                                          New SqlParameter("@IdUserProfil", idUserProfil))
        End Function

        ''' <summary>
        ''' Returns a loaded assignment, or Nothing when the procedure yields no row for
        ''' idUserProfil.
        ''' </summary>
        Public Shared Function Load(ByVal idUserProfil As Integer) As AffectationUsers
            Dim dRow As DataRow = ReadData(idUserProfil)
            If dRow IsNot Nothing Then
                Return New AffectationUsers(dRow, 1)
            End If
            Return Nothing
        End Function

    End Class

    ''' <summary>
    ''' Typed collection of assignments; with both constructors private, callers obtain instances
    ''' through the shared NewInstance and Load factories.
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class AffectationUsersCollection
        Inherits BaseProgsUpdatableDataEntityCollection(Of AffectationUsers)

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

        Public Shared Shadows Function NewInstance() As AffectationUsersCollection
            Return New AffectationUsersCollection
        End Function

        ''' <summary>
        ''' Creates an empty collection and fills it from the given sequence through the base
        ''' InitializeCollection.
        ''' </summary>
        Public Shared Shadows Function NewInstance(ByVal queryResult As IEnumerable(Of AffectationUsers)) As AffectationUsersCollection
            Dim col As AffectationUsersCollection = AffectationUsersCollection.NewInstance
            col.InitializeCollection(queryResult)
            Return col
        End Function

        ''' <summary>
        ''' Load overloads: without argument every assignment, with a user or a profile only the
        ''' matching assignments; a handler, when given, receives data-processing events during the
        ''' fetch.
        ''' </summary>
        Public Shared Shadows Function Load() As AffectationUsersCollection
            Return AffectationUsersCollection.InternalLoad(Nothing)
        End Function

        Public Shared Shadows Function Load(ByVal handler As EventHandler(Of DataProcessingEventArgs)) As AffectationUsersCollection
            Return AffectationUsersCollection.InternalLoad(handler)
        End Function

        Public Shared Shadows Function Load(ByVal util As RegisteredUser) As AffectationUsersCollection
            Return AffectationUsersCollection.InternalLoad(util, Nothing)
        End Function

        Public Shared Shadows Function Load(ByVal util As RegisteredUser, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As AffectationUsersCollection
            Return AffectationUsersCollection.InternalLoad(util, handler)
        End Function

        Public Shared Shadows Function Load(ByVal prof As Profil) As AffectationUsersCollection
            Return AffectationUsersCollection.InternalLoad(prof, Nothing)
        End Function

        Public Shared Shadows Function Load(ByVal prof As Profil, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As AffectationUsersCollection
            Return AffectationUsersCollection.InternalLoad(prof, handler)
        End Function

        ''' <summary>
        ''' Load sequence shared by the three InternalLoad variants: attach events, fetch the table,
        ''' fill, detach. A Nothing table makes the method return Nothing instead of an empty
        ''' collection, so callers have to test the result.
        ''' </summary>
        Private Shared Function InternalLoad(ByVal handler As EventHandler(Of DataProcessingEventArgs)) As AffectationUsersCollection
            'ON RECUPERE LE WORKER
            Dim oWork As ProgsDataWorker = ProgsDataWorker.NewInstance

            'ON CREE UNE OCCURENCE DE LA COLLECTION QUI RECEVRA LES DONNEES
            Dim col As AffectationUsersCollection = AffectationUsersCollection.NewInstance
            AffectationUsersCollection.ConnectDataProcessingEvents(col, oWork, handler)

            Dim dt As DataTable = oWork.GetDataTable(handler, _
                                                     CommandType.StoredProcedure, _
                                                     "progs.sp_getcol_AUTH_USERPROFILS_All")

            If dt Is Nothing Then
                col = Nothing
            Else
                col.Fill(True, dt)
            End If

            ' Events are detached after the fetch in both outcomes, so the handler does not stay
            ' attached to the worker.
            AffectationUsersCollection.DisconnectDataProcessingEvents(col, oWork, handler)

            Return col
        End Function

        Private Shared Function InternalLoad(ByVal util As RegisteredUser, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As AffectationUsersCollection
            If util Is Nothing Then Throw New ArgumentNullException("util")
            'ON RECUPERE LE WORKER
            Dim oWork As ProgsDataWorker = ProgsDataWorker.NewInstance

            'ON CREE UNE OCCURENCE DE LA COLLECTION QUI RECEVRA LES DONNEES
            Dim col As AffectationUsersCollection = AffectationUsersCollection.NewInstance
            AffectationUsersCollection.ConnectDataProcessingEvents(col, oWork, handler)

            Dim dt As DataTable = oWork.GetDataTable(handler, _
                                                     CommandType.StoredProcedure, _
                                                     "progs.sp_getcol_AUTH_USERPROFILS_CdUser", _
                                                     New SqlParameter("@CdUser", util.IdUser))

            If dt Is Nothing Then
                col = Nothing
            Else
                col.Fill(True, dt)
            End If

            AffectationUsersCollection.DisconnectDataProcessingEvents(col, oWork, handler)

            Return col
        End Function

        Private Shared Function InternalLoad(ByVal prof As Profil, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As AffectationUsersCollection
            If prof Is Nothing Then Throw New ArgumentNullException("prof")
            'ON RECUPERE LE WORKER
            Dim oWork As ProgsDataWorker = ProgsDataWorker.NewInstance

            'ON CREE UNE OCCURENCE DE LA COLLECTION QUI RECEVRA LES DONNEES
            Dim col As AffectationUsersCollection = AffectationUsersCollection.NewInstance
            AffectationUsersCollection.ConnectDataProcessingEvents(col, oWork, handler)

            Dim dt As DataTable = oWork.GetDataTable(handler, _
                                                     CommandType.StoredProcedure, _
                                                     "progs.sp_getcol_AUTH_USERPROFILS_CdProfil", _
                                                     New SqlParameter("@CdProfil", prof.IdProfil))

            If dt Is Nothing Then
                col = Nothing
            Else
                col.Fill(True, dt)
            End If

            AffectationUsersCollection.DisconnectDataProcessingEvents(col, oWork, handler)

            Return col
        End Function

    End Class
End Namespace
