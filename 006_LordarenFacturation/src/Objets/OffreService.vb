' Models one service offer, made of an organisme code, a label, an optional detail and a contract
' type, identified by an integer key kept in the base entity. Rows come from stored procedures
' through InterServicesDataWorker and are mapped in FillEntityFromDataRow. Saving sends every
' field to a single stored procedure whose behaviour is chosen by a mode character. Validation and
' Delete block incomplete or in-use offers before the base class acts. A shared, lazily created
' dictionary caches offers by key and is filled one row at a time by GetOffreService and
' OffreServiceExists.
Imports Lordaren.InterServices.Data
Imports Lordaren.InterServices.Objets
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Core.SqlServer
Imports GallaTor.UI.Core
Imports System.Runtime.Serialization

Namespace Objets

    <Serializable()> _
    Public NotInheritable Class OffreService
        Inherits SqlServerUpdatableDataEntity
        Implements ICopyable(Of OffreService)

#Region "Constructeurs et est cloneable"

        ''' <summary>
        ''' A new offer starts with empty strings rather than Nothing, so OnValidating rejects it
        ''' until the organisme code, the label and the contract type have been set.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            _CdOrganisme = String.Empty
            _Intitule = String.Empty
            _Detail = String.Empty
            _TypeContrat = String.Empty
        End Sub

        ''' <summary>
        ''' Called only by Load, which passes a row position of 1 for the single row returned by
        ''' ReadData.
        ''' </summary>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        <Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' The four strings are written in a fixed order after the base data, and
        ''' InternalDeserializeOwnedData must read them back in exactly that order.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            MyBase.InternalSerializeOwnedData(writer, context)

            writer.WriteOptimized(_CdOrganisme)
            writer.WriteOptimized(_Intitule)
            writer.WriteOptimized(_Detail)
            writer.WriteOptimized(_TypeContrat)
        End Sub

        ''' <summary>
        ''' Mirrors InternalSerializeOwnedData: the base data is read first, then the strings in the
        ''' same order they were written.
        ''' </summary>
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)
            If reader Is Nothing Then Throw New ArgumentNullException("reader")
            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader
                _CdOrganisme = .ReadOptimizedString()
                _Intitule = .ReadOptimizedString()
                _Detail = .ReadOptimizedString()
                _TypeContrat = .ReadOptimizedString()
            End With
        End Sub

        Public Overloads Function Copy() As OffreService Implements ICopyable(Of OffreService).Copy
            Return CType(MyBase.CopyCore(), OffreService)
        End Function

#End Region

#Region "Implémentations spécifiques"

        ''' <summary>
        ''' Used when the entity is refreshed from the database; it runs the same single-row query
        ''' as Load, keyed by the current IdOffreService.
        ''' </summary>
        Protected Overrides ReadOnly Property ReloadDataRow() As System.Data.DataRow
            Get
                Return ReadData(Me.IdOffreService)
            End Get
        End Property

        Protected Overrides ReadOnly Property UpdateDataWorker() As GallaTor.Data.DBWorker
            Get
                Return InterServicesDataWorker.NewInstance()
            End Get
        End Property

        ''' <summary>
        ''' The key column is cast to Integer and becomes the primary key. The organisme code is
        ''' trimmed because it is a fixed-width Char(5) value. A null Detail becomes an empty
        ''' string. The other columns use ToString, so a DBNull there also yields an empty string.
        ''' </summary>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            If dRow Is Nothing Then Throw New ArgumentNullException("dRow")

            MyBase.SetObjectDatabasePrimaryKeyValue(CType(dRow("IdOffreService"), Integer))

            _CdOrganisme = dRow("CdOrganisme").ToString().Trim()
            _Intitule = dRow("Intitule").ToString()
            _Detail = If(dRow.IsNull("Detail"), String.Empty, dRow("Detail").ToString())
            _TypeContrat = dRow("TypeContrat").ToString()
        End Sub

        ''' <summary>Sauvegarder en base cette entité métier</summary>
        Protected Overrides Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean
            ' On insert the key is sent as DBNull in an InputOutput parameter, and the procedure
            ' writes the created key back into it. In any other mode the current key is sent. The
            ' parameter sizes (5, 150, 250 and 2 characters) give the widths the procedure
            ' receives.
            Dim pIdOffreService As New Microsoft.Data.SqlClient.SqlParameter("@IdOffreService", SqlDbType.Int) With {.Direction = ParameterDirection.InputOutput, .Value = If(mode = ModeInsert, DBNull.Value, FillParameter(Me.IdOffreService))}
            Dim qr As QueryResult = ExecuteNonQuery(CommandType.StoredProcedure, "dbo.Action_FAC_OFFRE_SERVICE",
                New Microsoft.Data.SqlClient.SqlParameter("@MODE", SqlDbType.Char, 1) With {.Value = FillParameter(mode)},
                pIdOffreService,
                New Microsoft.Data.SqlClient.SqlParameter("@CdOrganisme", SqlDbType.Char, 5) With {.Value = FillParameter(Me._CdOrganisme)},
                New Microsoft.Data.SqlClient.SqlParameter("@Intitule", SqlDbType.VarChar, 150) With {.Value = FillParameter(Me._Intitule)},
                New Microsoft.Data.SqlClient.SqlParameter("@Detail", SqlDbType.VarChar, 250) With {.Value = FillParameter(Me._Detail)},
                New Microsoft.Data.SqlClient.SqlParameter("@TypeContrat", SqlDbType.Char, 2) With {.Value = FillParameter(Me._TypeContrat)})
            ' The new key is read back only when the insert succeeds; an update keeps the key the
            ' entity already has.
            Dim success As Boolean = ProcessEntityWithUpdateResults(qr)
            ' Sur une insertion, la procédure rend la clé créée.
            If success AndAlso mode = ModeInsert Then SetObjectDatabasePrimaryKeyValue(CInt(pIdOffreService.Value))
            Return success
        End Function

        ''' <summary>
        ''' Procède à la validation de l'état de l'entité
        ''' </summary>
        ''' <param name="e">Arguments de l'événement appelant de validation.</param>
        Protected Overrides Sub OnValidating(ByVal e As GallaTor.Objets.Core.ValidatingEventArgs)
            If e Is Nothing Then Throw New ArgumentNullException("e")

            ' Base validation runs first. The checks then stop at the first missing field, so the
            ' user sees only one warning per attempt, in the order organisme code, label, contract
            ' type. Detail is optional.
            MyBase.OnValidating(e)
            If String.IsNullOrEmpty(Me.CodeOrganisme) Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, _
                                           "Le code organisme pour cette offre de service " & _
                                           "est obligatoire !")
                e.Validated = False
                Exit Sub
            End If
            If String.IsNullOrEmpty(Me.Intitule) Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, _
                                           "L'intitulé de cette offre de service " & _
                                           "est obligatoire !")
                e.Validated = False
                Exit Sub
            End If
            If String.IsNullOrEmpty(Me.TypeContrat) Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, _
                                           "Le type de contrat de cette offre de service " & _
                                           "est obligatoire !")
                e.Validated = False
                Exit Sub
            End If
        End Sub

        ''' <summary>
        ''' Supprime l'objet de la base de données
        ''' </summary>
        ''' <returns>
        ''' True si la suppression a réussie; False sinon
        ''' </returns>
        Public Overrides Function Delete() As Boolean
            ' EstUtilise queries the database on every access, so each Delete call costs one extra
            ' round trip before the base deletion runs.
            If Me.EstUtilise Then
                UserMessage.MessageCritical(WarnTitleSuppressionImpossible, _
                                            "L'offre de service '{1} ({0})' ne peut être supprimée " & _
                                            "car elle est utilisée dans des produits !", Me.IdOffreService, Me.Intitule)

                Return False
            End If

            Return MyBase.Delete()
        End Function

        ''' <summary>
        ''' Retourne l'identification de l'entité métier
        ''' </summary>
        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                ' The key is rendered as an invariant-culture number string, so the text is the
                ' same whatever the current culture.
                Return Me.IdOffreService.ToNumberInvariantString()
            End Get
        End Property

        ''' <summary>
        ''' Retourne le type de l'entité métier
        ''' </summary>
        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Offre de service"
            End Get
        End Property

        ''' <summary>
        ''' Retourne l'identifiant de l'offre de service
        ''' </summary>
        Public ReadOnly Property IdOffreService() As Integer
            Get
                Return CType(MyBase.DatabasePrimaryKeyValue, Integer)
            End Get
        End Property

        ''' <summary>
        ''' Retourne ou définit l'objet métier organisme
        ''' </summary>
        Public Property Organisme() As Organisme
            Get
                ' Nothing is cached here: each read looks up the organisme again from the stored
                ' code.
                Return Organisme.GetOrganisme(_CdOrganisme)
            End Get
            Set(ByVal value As Organisme)
                ' Only the organisme's key is stored, and Nothing clears it to an empty string.
                ' Change events name both Organisme and CodeOrganisme because the read-only
                ' CodeOrganisme exposes the same field.
                Dim newVal As String = If(value Is Nothing, String.Empty, value.IdOrganisme)
                If Not Object.Equals(_CdOrganisme, newVal) Then
                    MyBase.OnPropertyChanging("Organisme", "CodeOrganisme")
                    _CdOrganisme = newVal
                    MyBase.OnPropertyChanged("Organisme", "CodeOrganisme")
                End If
            End Set
        End Property

        Private _CdOrganisme As String
        ''' <summary>
        ''' Retourne le code de l'organisme
        ''' </summary>
        Public ReadOnly Property CodeOrganisme() As String
            Get
                Return _CdOrganisme
            End Get
        End Property

        Private _Intitule As String
        ''' <summary>
        ''' Retourne ou définit l'intitulé de l'offre de service
        ''' </summary>
        Public Property Intitule() As String
            Get
                Return _Intitule
            End Get
            Set(ByVal value As String)
                ' Object.Equals keeps an unchanged value from raising change events. Nothing and
                ' an empty string count as different, so switching between them does raise the
                ' events.
                If Not Object.Equals(_Intitule, value) Then
                    MyBase.OnPropertyChanging("Intitule")
                    _Intitule = value
                    MyBase.OnPropertyChanged("Intitule")
                End If
            End Set
        End Property

        Private _Detail As String
        ''' <summary>
        ''' Retourne ou définit le détail de l'offre de service
        ''' </summary>
        Public Property Detail() As String
            Get
                Return _Detail
            End Get
            Set(ByVal value As String)
                If Not Object.Equals(_Detail, value) Then
                    MyBase.OnPropertyChanging("Detail")
                    _Detail = value
                    MyBase.OnPropertyChanged("Detail")
                End If
            End Set
        End Property

        Private _TypeContrat As String
        ''' <summary>
        ''' Retourne ou définit le type de contrat de l'offre de service
        ''' </summary>
        Public Property TypeContrat() As String
            Get
                Return _TypeContrat
            End Get
            Set(ByVal value As String)
                If Not Object.Equals(_TypeContrat, value) Then
                    MyBase.OnPropertyChanging("TypeContrat")
                    _TypeContrat = value
                    MyBase.OnPropertyChanged("TypeContrat")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Indique si l'offre de service est utilisée
        ''' </summary>
        Public ReadOnly Property EstUtilise() As Boolean
            Get
                ' Delegates to IsUsed, so every read hits the database.
                Return IsUsed(Me)
            End Get
        End Property

#End Region


#Region "Membres liés à la persistance"

        ''' <summary>
        ''' Returns the single row for the key, or whatever GetDataRow yields when nothing matches,
        ''' which Load treats as not found when it is Nothing.
        ''' </summary>
        Private Shared Function ReadData(ByVal idOffreService As Integer) As DataRow
            Return InterServicesDataWorker.NewInstance _
                                    .GetDataRow(CommandType.StoredProcedure, _
                                                 "dbo.sp_get_FAC_OFFRE_SERVICE", _
                                                 New Microsoft.Data.SqlClient.SqlParameter("@IdOffreService", (idOffreService)))
        End Function

        Public Shared Function IsUsed(ByVal os As OffreService) As Boolean
            If os Is Nothing Then Throw New ArgumentNullException("os")
            Dim cmd As Integer
            cmd = CType(InterServicesDataWorker.NewInstance() _
                                    .ExecuteScalar(CommandType.StoredProcedure, _
                                                 "dbo.sp_getused_FAC_OFFRE_SERVICE", _
                                                 New Microsoft.Data.SqlClient.SqlParameter("@CdOffreService", os.IdOffreService)), _
               Integer)

            Return cmd > 0
        End Function

        ''' <summary>
        ''' Returns Nothing for an unknown key. This method neither reads nor fills the shared
        ''' dictionary, so it always goes to the database.
        ''' </summary>
        Public Shared Function Load(ByVal idOffreService As Integer) As OffreService
            Dim dRow As DataRow = ReadData(idOffreService)

            If dRow IsNot Nothing Then
                Return New OffreService(dRow, 1)
            End If

            Return Nothing
        End Function

#End Region

#Region "Partie Dictionary"

        ''' <summary>
        ''' Cache of offers keyed by IdOffreService. The constructor that takes a sequence uses Add,
        ''' so two offers with the same key throw an ArgumentException.
        ''' </summary>
        <Serializable()> _
        Private NotInheritable Class OffreServiceDictionary
            Inherits Dictionary(Of Integer, OffreService)

            Public Sub New()
                MyBase.New()
            End Sub

            Public Sub New(ByVal queryResult As IEnumerable(Of OffreService))
                For Each offre As OffreService In queryResult
                    MyBase.Add(offre.IdOffreService, offre)
                Next
            End Sub

            Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
                MyBase.New(info, context)
            End Sub

            <Security.SecurityCritical()> _
            Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
                MyBase.GetObjectData(info, context)
            End Sub

        End Class

        ''' <summary>
        ''' Shared by every caller in the process. It stays Nothing until the Dictionary property
        ''' first creates it, and ResetDictionary sets it back to Nothing.
        ''' </summary>
        Private Shared _DicOffre As OffreServiceDictionary

        ''' <summary>
        ''' Creates an empty cache on first access or after ResetDictionary, so callers never see
        ''' Nothing.
        ''' </summary>
        Private Shared ReadOnly Property Dictionary() As OffreServiceDictionary
            Get
                If _DicOffre Is Nothing Then
                    _DicOffre = New OffreServiceDictionary
                End If

                Return _DicOffre
            End Get
        End Property

        ''' <summary>
        ''' A cached key returns the same instance every time. For example, the first call for key
        ''' 12 loads the row and stores it, and a second call returns that stored object without
        ''' querying. Keys that are not found are not remembered, so asking again for a missing key
        ''' queries again.
        ''' </summary>
        Public Shared Function GetOffreService(ByVal idOffreService As Integer) As OffreService
            If Dictionary.ContainsKey(idOffreService) Then
                Return Dictionary(idOffreService)
            End If

            UpdateDictionary(idOffreService)
            Return If(Dictionary.ContainsKey(idOffreService), Dictionary(idOffreService), Nothing)
        End Function

        ''' <summary>
        ''' Indique si l'offre de service existe
        ''' </summary>
        Public Shared Function OffreServiceExists(ByVal idOffreService As Integer) As Boolean
            ' Same cache-then-load path as GetOffreService, so a positive answer leaves the offer
            ' cached for later lookups.
            If Dictionary.ContainsKey(idOffreService) Then Return True

            UpdateDictionary(idOffreService)
            Return Dictionary.ContainsKey(idOffreService)
        End Function

        ''' <summary>
        ''' Adds the offer only when Load finds it. Callers check ContainsKey first, so Add is not
        ''' reached for a key that is already present.
        ''' </summary>
        Private Shared Sub UpdateDictionary(ByVal idOffreService As Integer)
            Dim obj As OffreService = Load(idOffreService)
            If obj IsNot Nothing Then
                Dictionary.Add(idOffreService, obj)
            End If
        End Sub

        ''' <summary>
        ''' Réinitialise le dictionnaire en cache
        ''' </summary>
        Public Shared Sub ResetDictionary()
            ' Drops the whole cache. Offers already handed out keep their state, but later lookups
            ' reload them from the database.
            _DicOffre = Nothing
        End Sub

        ''' <summary>
        ''' Evicts one key. It does nothing if the cache was never created or does not hold that
        ''' key.
        ''' </summary>
        Private Shared Sub ResetDictionary(ByVal idOffreService As Integer)
            If _DicOffre IsNot Nothing AndAlso _DicOffre.ContainsKey(idOffreService) Then
                _DicOffre.Remove(idOffreService)
            End If
        End Sub

#End Region

    End Class

End Namespace
