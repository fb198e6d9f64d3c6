' Profil is an updatable entity for one profile row. It is filled from a DataRow, checked in
' OnValidating, saved through a stored procedure, and serialized field by field. Its rights
' assignments and user assignments load lazily on first access. Their ListChanged events are
' relayed as property changes, and saving or deleting the profile cascades to them. A shared
' dictionary keyed by IdProfil caches every profile from ProfilCollection.Load; a successful save
' clears it, so the next lookup rebuilds it. ProfilCollection runs one stored procedure per loader
' and returns Nothing when no table comes back.
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports GallaTor.UI.Core
Imports Microsoft.Data.SqlClient

Namespace Lordaren.Progs.Objets.Security
	''' <summary>
	''' Sealed, and its DataRow and serialization constructors are private, so outside code can only
	''' create a new profile through the application constructor.
	''' </summary>
	<Serializable>
	Public NotInheritable Class Profil
		Inherits ProgsUpdatableDataEntity

#Region " Constructeurs "
		Public Sub New(ByVal app As LordarenApplication)
			If (app Is Nothing) Then Throw New ArgumentNullException(NameOf(app))

			' Only the application's code is kept; Application looks the application up again from
			' this code on each read.
			_CdApplication = app.IdApplication
		End Sub

		Private Sub New(ByVal dRow As DataRow,
										ByVal rowPosition As Integer)
			MyBase.New(dRow, rowPosition)
		End Sub

		Private Sub New(ByVal info As Runtime.Serialization.SerializationInfo,
						 ByVal context As Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
		End Sub
#End Region

#Region " Eléments de BaseDataEntity "
		<System.Security.SecurityCritical>
		Public Overrides Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo,
																			 ByVal context As Runtime.Serialization.StreamingContext)
			MyBase.GetObjectData(info, context)
		End Sub

		''' <summary>
		''' The write order here must match the read order in InternalDeserializeOwnedData exactly:
		''' application code, name, description, rights loaded flag, rights collection, users loaded
		''' flag, users collection.
		''' </summary>
		Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter,
																											 ByVal context As Object)
			If (writer Is Nothing) Then Throw New ArgumentNullException(NameOf(writer))

			MyBase.InternalSerializeOwnedData(writer, context)
			writer.WriteOptimized(_CdApplication)
			writer.WriteOptimized(_NomProfil)
			writer.WriteOptimized(_Description)
			' The loaded flag travels with the collection, so a restored copy whose rights were
			' already loaded does not query the database again on its first Droits access.
			writer.Write(_Loaded_Droits)
			writer.WriteObject(_Droits)
			writer.Write(_Loaded_Users)
			writer.WriteObject(_Users)
		End Sub

		Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader,
																												   ByVal context As Object)
			If (reader Is Nothing) Then Throw New ArgumentNullException(NameOf(reader))

			MyBase.InternalDeserializeOwnedData(reader, context)
			With reader
				' The reads mirror the writes in InternalSerializeOwnedData; any field added there
				' must be read here at the same position.
				_CdApplication = .ReadOptimizedInt32
				_NomProfil = .ReadOptimizedString
				_Description = .ReadOptimizedString
				_Loaded_Droits = .ReadBoolean
				_Droits = DirectCast(.ReadObject, AffectationDroitCollection)
				If (_Droits IsNot Nothing) Then
					' The handler is attached again here, so edits to the restored collection
					' raise Droits changes on the profile, as they do after LoadRelatedDroits.
					AddHandler _Droits.ListChanged, AddressOf HandleSubCollectionsListChanged
				End If
				_Loaded_Users = .ReadBoolean
				_Users = DirectCast(.ReadObject, AffectationUsersCollection)
				If (_Users IsNot Nothing) Then
					AddHandler _Users.ListChanged, AddressOf HandleSubCollectionsListChanged
				End If
			End With
		End Sub

		Public Overrides Function ToString() As String
			' Returns the profile name, which is Nothing on a new profile until NomProfil is set.
			Return _NomProfil
		End Function
#End Region

#Region " Méthodes implémentées "
		Public Overrides ReadOnly Property IdentiteEntiteMetier As String
			Get
				' Gives "N/A" while the entity has no primary key, for example before its first
				' insert.
				If (DatabasePrimaryKeyValue IsNot Nothing) Then
					Return DatabasePrimaryKeyValue.ToString
				End If
				Return "N/A"
			End Get
		End Property

		Public Overrides ReadOnly Property TypeEntiteMetier As String
			Get
				Return "Profil"
			End Get
		End Property

		Protected Overrides Sub OnValidating(ByVal e As ValidatingEventArgs)
			If (e Is Nothing) Then Throw New ArgumentNullException(NameOf(e))

			' Checks stop at the first failure; each one shows a warning and sets Validated to
			' False. The database name check runs last, so it only runs once the application and
			' the name are known to be set.
			MyBase.OnValidating(e)
			' App non renseignée
			If (Application Is Nothing) Then
				UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Un code d'application valide est obligatoire !")
				e.Validated = False
				Exit Sub
			End If
			' Nom de profil non renseigné
			If (String.IsNullOrEmpty(_NomProfil)) Then
				UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le nom du profil est obligatoire !")
				e.Validated = False
				Exit Sub
			End If
			' Nom de profil déjà existant pour l'application
			If NomExists(Me) Then
				UserMessage.MessageWarning(WarnTitleUidExists, "Le nom de profil '{0}' n'est pas valide car il est déjà utilisé pour un autre profil de l'application '{1}' !", _NomProfil, Application.Nom)
				e.Validated = False
				Exit Sub
			End If
		End Sub

		Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow,
																												 ByVal rowPosition As Integer)
			If (dRow Is Nothing) Then Throw New ArgumentNullException(NameOf(dRow))

			' The key is set first, so IdProfil is usable by anything that runs after the fill.
			SetObjectDatabasePrimaryKeyValue(CInt(dRow("IdProfil")))
			' DirectCast needs the column to hold a boxed Integer; any other numeric type throws
			' InvalidCastException, whereas the CInt on the line above converts.
			_CdApplication = DirectCast(dRow("CdApplication"), Integer)
			_NomProfil = dRow("NomProfil").ToString()
			' Description is read only when the result set has that column; otherwise _Description
			' keeps whatever it held. A database null becomes an empty string.
			If (dRow.Table.Columns.Contains("Description")) Then
				_Description = If((dRow.IsNull("Description")), String.Empty, dRow("Description").ToString())
			End If

			' Clearing both flags makes the next Droits or Utilisateurs read reload from the
			' database, so a refilled row does not keep assignments from an earlier state.
			_Loaded_Droits = False
			_Loaded_Users = False
		End Sub

		''' <summary>
		''' Enregistrement par progs.Action_AUTH_PROFILS ; une insertion relit l'IdProfil créé. Le cache
		''' des profils est vidé après un enregistrement réussi, comme celui des types de droits.
		''' </summary>
		Protected Overrides Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean
			' @IdProfil is InputOutput. An insert sends DBNull and reads back the generated id;
			' any other mode sends the current IdProfil.
			Dim pIdProfil As New SqlParameter("@IdProfil", SqlDbType.Int) With {.Direction = ParameterDirection.InputOutput, .Value = If(mode = ModeInsert, DBNull.Value, FillParameter(IdProfil))}
			Dim ok As Boolean = ProcessEntityWithUpdateResults(ExecuteNonQuery(CommandType.StoredProcedure, "progs.Action_AUTH_PROFILS",
				New SqlParameter("@MODE", SqlDbType.Char, 1) With {.Value = FillParameter(mode)},
				pIdProfil,
				New SqlParameter("@CdApplication", SqlDbType.Int) With {.Value = FillParameter(_CdApplication)},
				New SqlParameter("@NomProfil", SqlDbType.VarChar, 50) With {.Value = FillParameter(_NomProfil)},
				New SqlParameter("@Description", SqlDbType.VarChar, 255) With {.Value = FillParameter(_Description)}))
			' On a successful insert, the key comes from the output parameter. Without this step,
			' IdProfil would not reflect the new row for the dependence updates that use it.
			If ok AndAlso mode = ModeInsert Then SetObjectDatabasePrimaryKeyValue(CInt(pIdProfil.Value))
			If ok Then ResetDictionary()
			Return ok
		End Function

		Protected Overrides ReadOnly Property ReloadDataRow As DataRow
			Get
				' Reloads the row by the current IdProfil through the single-profile stored
				' procedure.
				Return ReadData(IdProfil)
			End Get
		End Property

		''' <summary>
		''' Reading Droits and Utilisateurs loads them first if needed. The first assignment whose
		''' Delete fails ends the loop with False, and the profile row itself is then not deleted.
		''' </summary>
		Public Overrides Function Delete() As Boolean
			For Each auth As AffectationDroit In Droits
				If Not auth.Delete Then Return False
			Next
			For Each auth As AffectationUsers In Utilisateurs
				If Not auth.Delete Then Return False
			Next
			Return MyBase.Delete
		End Function

		''' <summary>
		''' After an insert, each assignment not marked for deletion receives the new IdProfil
		''' through MajCodeProfil and is saved on its own. The first failed save returns False.
		''' </summary>
		Protected Overrides Function DependanceUpdateAfterAdding() As Boolean
			For Each affect As AffectationDroit In Me.Droits
				If affect.DataState <> DataState.Delete Then
					affect.MajCodeProfil(Me.IdProfil)
					If Not affect.SaveToDatabase Then Return False
				End If
			Next
			For Each affect As AffectationUsers In Me.Utilisateurs
				If affect.DataState <> DataState.Delete Then
					affect.MajCodeProfil(Me.IdProfil)
					If Not affect.SaveToDatabase Then Return False
				End If
			Next
			Return MyBase.DependanceUpdateAfterAdding
		End Function

		Protected Overrides Function DependanceUpdateBeforeModifying() As Boolean
			' AndAlso checks the loaded flag before reading Droits, so a collection that was never
			' loaded is skipped without a database query. Only a dirty collection is saved.
			If _Loaded_Droits AndAlso Me.Droits IsNot Nothing AndAlso Me.Droits.IsDirty Then
				If Not Me.Droits.SaveToDatabase Then Return False
			End If
			If _Loaded_Users AndAlso Me.Utilisateurs IsNot Nothing AndAlso Me.Utilisateurs.IsDirty Then
				If Not Me.Utilisateurs.SaveToDatabase Then Return False
			End If
			Return MyBase.DependanceUpdateBeforeModifying
		End Function

		Protected Overrides Function DependanceUpdateBeforeDeleting() As Boolean
			' There is no loaded-flag check here, so reading Droits loads the collection from the
			' database if it has not been loaded yet.
			If Me.Droits IsNot Nothing AndAlso Me.Droits.IsDirty Then
				If Not Me.Droits.SaveToDatabase Then Return False
			End If
			If Me.Utilisateurs IsNot Nothing AndAlso Me.Utilisateurs.IsDirty Then
				If Not Me.Utilisateurs.SaveToDatabase Then Return False
			End If
			Return MyBase.DependanceUpdateBeforeDeleting
		End Function
#End Region

		Public ReadOnly Property IdProfil As Integer
			Get
				' The key is converted with CInt on every read; there is no separate id field.
				Return CInt(DatabasePrimaryKeyValue)
			End Get
		End Property

		Private _CdApplication As Integer
		Public ReadOnly Property Application As LordarenApplication
			Get
				' A lookup runs on every read. When the code is unknown, the getter sets the
				' stored code to 0 as a side effect, so CodeApplication and a later save then use
				' 0.
				If LordarenApplication.ApplicationExists(_CdApplication) Then
					Return LordarenApplication.GetApplication(_CdApplication)
				End If
				_CdApplication = 0
				Return Nothing
			End Get
		End Property
		Public ReadOnly Property CodeApplication As Integer
			Get
				Return _CdApplication
			End Get
		End Property
		Public ReadOnly Property NomApplication As String
			Get
				' Application is evaluated twice here, so there are two lookups per call.
				If (Application IsNot Nothing) Then
					Return Application.Nom
				End If
				Return String.Empty
			End Get
		End Property

		Private _NomProfil As String
		Public Property NomProfil As String
			Get
				Return _NomProfil
			End Get
			Set(ByVal value As String)
				' Shared Equals compares the strings by value, so assigning the same text raises
				' no change notifications. Nothing and an empty string still count as different.
				If (Not Equals(_NomProfil, value)) Then
					OnPropertyChanging(NameOf(NomProfil))
					_NomProfil = value
					OnPropertyChanged(NameOf(NomProfil))
				End If
			End Set
		End Property

		Private _Description As String
		Public Property Description As String
			Get
				Return _Description
			End Get
			Set(ByVal value As String)
				If (Not Equals(_Description, value)) Then
					OnPropertyChanging(NameOf(Description))
					_Description = value
					OnPropertyChanged(NameOf(Description))
				End If
			End Set
		End Property

#Region " Affectation des droits au profil "
		''' <summary>
		''' False means the next Droits or NombreDroits read loads the collection.
		''' </summary>
		Private _Loaded_Droits As Boolean
		Private _Droits As AffectationDroitCollection
		Public ReadOnly Property Droits As AffectationDroitCollection
			Get
				LoadRelatedDroits()
				Return _Droits
			End Get
		End Property
		Public ReadOnly Property NombreDroits As Integer
			Get
				' Counting goes through Droits, so reading the count triggers the lazy load.
				Return Droits.Count
			End Get
		End Property

		Public Sub ReloadDroits()
			' Clearing the flag forces LoadRelatedDroits to replace _Droits with a fresh load, so
			' unsaved edits in the old collection no longer belong to the profile.
			_Loaded_Droits = False
			LoadRelatedDroits()
		End Sub

		Private Sub LoadRelatedDroits()
			If (Not _Loaded_Droits) Then
				OnPropertyChanging(NameOf(Droits), NameOf(NombreDroits))

				' The handler is removed from the old instance before it is replaced, so the old
				' collection stops raising changes on this profile.
				If _Droits IsNot Nothing Then RemoveHandler _Droits.ListChanged, AddressOf HandleSubCollectionsListChanged
				_Droits = AffectationDroitCollection.Load(Me)
				' A Nothing result from Load becomes an empty collection, so Droits never returns
				' Nothing once loaded.
				If (_Droits Is Nothing) Then _Droits = AffectationDroitCollection.NewInstance
				AddHandler _Droits.ListChanged, AddressOf HandleSubCollectionsListChanged

				_Loaded_Droits = True

				' The load is reported with the KeepDatastate variant, the same one used for sync
				' updates in HandleSubCollectionsListChanged, rather than with OnPropertyChanged.
				OnPropertyChangedWithKeepDatastate(NameOf(Droits), NameOf(NombreDroits))
			End If
		End Sub
#End Region

#Region " Affectation aux utilisateurs "
		''' <summary>
		''' False means the next Utilisateurs or NombreUtilisateurs read loads the collection.
		''' </summary>
		Private _Loaded_Users As Boolean
		Private _Users As AffectationUsersCollection
		Public ReadOnly Property Utilisateurs As AffectationUsersCollection
			Get
				LoadRelatedUsers()
				Return _Users
			End Get
		End Property
		Public ReadOnly Property NombreUtilisateurs As Integer
			Get
				Return Utilisateurs.Count
			End Get
		End Property

		''' <summary>
		''' Works like LoadRelatedDroits: it detaches the old handler, replaces Nothing with an
		''' empty collection, attaches the handler and reports the change with the KeepDatastate
		''' variant.
		''' </summary>
		Private Sub LoadRelatedUsers()
			If (Not _Loaded_Users) Then
				OnPropertyChanging(NameOf(Utilisateurs), NameOf(NombreUtilisateurs))

				If _Users IsNot Nothing Then RemoveHandler _Users.ListChanged, AddressOf HandleSubCollectionsListChanged
				_Users = AffectationUsersCollection.Load(Me)
				If (_Users Is Nothing) Then _Users = AffectationUsersCollection.NewInstance
				AddHandler _Users.ListChanged, AddressOf HandleSubCollectionsListChanged

				_Loaded_Users = True

				OnPropertyChangedWithKeepDatastate(NameOf(Utilisateurs), NameOf(NombreUtilisateurs))
			End If
		End Sub
#End Region

		Public Sub TraiterAffectationDroits(ByVal updateElements As IEnumerable(Of AffectationDroit))
			If updateElements Is Nothing Then Throw New ArgumentNullException(NameOf(updateElements))

			' copie starts as every current right keyed by CodeTypeDroit, and anything still in it
			' at the end gets deleted. Add throws ArgumentException if two current rights share a
			' code. Example: current A, B, C; input A Update, D Create, B NoChanges. A's flags are
			' copied onto the existing A, D is added, B is kept, and C is deleted and removed.
			Dim copie As New Dictionary(Of String, AffectationDroit)
			For Each affect As AffectationDroit In Droits
				copie.Add(affect.CodeTypeDroit, affect)
			Next
			For Each affect As AffectationDroit In updateElements
				Select Case affect.DataState
					' For a right that already exists, the existing instance is kept and only its
					' six flags are overwritten; the incoming object is not inserted.
					Case DataState.Create, DataState.Update
						If copie.ContainsKey(affect.CodeTypeDroit) Then
							'MAJ des droits
							With copie(affect.CodeTypeDroit)
								.Acces = affect.Acces
								.Visualisation = affect.Visualisation
								.Execution = affect.Execution
								.Ajout = affect.Ajout
								.Modification = affect.Modification
								.Suppression = affect.Suppression
							End With
						Else
							'Droit à ajouter
							Droits.Add(affect)
						End If
						' Remove does nothing for a key that is absent, such as a newly added
						' right.
						copie.Remove(affect.CodeTypeDroit)
					Case DataState.NoChanges
						copie.Remove(affect.CodeTypeDroit)
					' An input marked Delete does not protect its key, so a matching current right
					' stays in copie and is deleted below.
					Case DataState.Delete
						'Non traité, on passe
				End Select
			Next
			' The loop runs over the dictionary, not over Droits, so removing from Droits inside
			' it is allowed.
			For Each affect As AffectationDroit In copie.Values
				affect.Delete()
				Droits.Remove(affect)
			Next
		End Sub
		Public Sub TraiterAffectationUtilisateurs(ByVal updateElements As IEnumerable(Of AffectationUsers))
			If updateElements Is Nothing Then Throw New ArgumentNullException(NameOf(updateElements))

			' Same reconciliation keyed by CodeUtilisateur, except that an existing user is left
			' untouched and no fields are copied. Example: current 5 and 7; input 7 Create, 9
			' Create. 9 is added, 7 is kept, and 5 is deleted and removed.
			Dim copie As New Dictionary(Of Integer, AffectationUsers)
			For Each affect As AffectationUsers In Utilisateurs
				copie.Add(affect.CodeUtilisateur, affect)
			Next
			For Each affect As AffectationUsers In updateElements
				Select Case affect.DataState
					Case DataState.Create, DataState.Update
						If copie.ContainsKey(affect.CodeUtilisateur) Then
							'Déjà existant, on ne fait rien
						Else
							'Ajout à la collection
							Utilisateurs.Add(affect)
						End If
						copie.Remove(affect.CodeUtilisateur)
					Case DataState.NoChanges
						copie.Remove(affect.CodeUtilisateur)
					Case DataState.Delete
						'Non traité, on passe
				End Select
			Next
			For Each affect As AffectationUsers In copie.Values
				affect.Delete()
				Utilisateurs.Remove(affect)
			Next
		End Sub

		Private Sub HandleSubCollectionsListChanged(ByVal sender As Object,
																							 ByVal e As System.ComponentModel.ListChangedEventArgs)
			' GetElementIsProcessingMajSync decides which variant to use: sync updates use
			' OnPropertyChangedWithKeepDatastate, and all other list changes use
			' OnPropertyChanged.
			Dim isMajSync As Boolean = UpdatableDataEntity.GetElementIsProcessingMajSync(e)
			' The sender is compared by reference with the current fields, so only the collections
			' this profile holds raise its Droits or Utilisateurs change.
			If (sender Is _Droits) Then
				If isMajSync Then
					OnPropertyChangedWithKeepDatastate(NameOf(Droits))
				Else
					OnPropertyChanged(NameOf(Droits))
				End If
			End If
			If (sender Is _Users) Then
				If isMajSync Then
					OnPropertyChangedWithKeepDatastate(NameOf(Utilisateurs))
				Else
					OnPropertyChanged(NameOf(Utilisateurs))
				End If
			End If
		End Sub

#Region " Méthodes Shared "
		<Serializable>
		Private NotInheritable Class ProfilDictionary
			Inherits Dictionary(Of Integer, Profil)

#Region " Constructeurs "
			Private Sub New()
			End Sub
			Public Sub New(ByVal queryResult As IEnumerable(Of Profil))
				For Each prof As Profil In queryResult
					MyBase.Add(prof.IdProfil, prof)
				Next
			End Sub
			Private Sub New(ByVal info As Runtime.Serialization.SerializationInfo,
							 ByVal context As Runtime.Serialization.StreamingContext)
				MyBase.New(info, context)
			End Sub
#End Region

#Region " Eléments de System.Collections.Generic.Dictionary "
			<System.Security.SecurityCritical>
			Public Overrides Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo,
																				 ByVal context As Runtime.Serialization.StreamingContext)
				MyBase.GetObjectData(info, context)
			End Sub
#End Region

#Region " Méthodes Shared "
			Public Shared Function Load() As ProfilDictionary
				Dim col As ProfilCollection = ProfilCollection.Load
				' A Nothing collection, meaning no table came back, becomes an exception, so the
				' shared cache is never set to Nothing by a failed load.
				If col Is Nothing Then Throw New InvalidOperationException("Une erreur s'est produite dans le chargement des profils.")
				Return New ProfilDictionary(col)
			End Function
#End Region
		End Class

		''' <summary>
		''' Shared cache for all profiles. It is built on the first GetProfil or ProfilExists call
		''' and dropped by ResetDictionary.
		''' </summary>
		Private Shared _DicRefProfil As ProfilDictionary
		Private Shared ReadOnly Property Dictionary As ProfilDictionary
			Get
				If (_DicRefProfil Is Nothing) Then
					_DicRefProfil = ProfilDictionary.Load
				End If
				Return _DicRefProfil
			End Get
		End Property

		''' <summary>
		''' Returns the cached instance, shared by all callers, or Nothing for an unknown id. The
		''' first call loads every profile.
		''' </summary>
		Public Shared Function GetProfil(ByVal idProfil As Integer) As Profil
			Dim dic As ProfilDictionary = Dictionary
			If (Not dic.ContainsKey(idProfil)) Then Return Nothing
			Return dic(idProfil)
		End Function
		Public Shared Function ProfilExists(ByVal idProfil As Integer) As Boolean
			Return Dictionary.ContainsKey(idProfil)
		End Function
		''' <summary>
		''' Called after a successful save; the next lookup reloads every profile from the database.
		''' </summary>
		Friend Shared Sub ResetDictionary()
			_DicRefProfil = Nothing
		End Sub

		''' <summary>
		''' Runs the single-profile stored procedure, filtered by IdProfil; used by ReloadDataRow.
		''' </summary>
		Private Shared Function ReadData(ByVal idProfil As Integer) As DataRow
			Return Data.ProgsDataWorker.NewInstance.GetDataRow(CommandType.StoredProcedure, "progs.sp_get_AUTH_PROFILS",
																												 New SqlParameter("@IdProfil", idProfil))
		End Function

		Public Shared Function NomExists(ByVal prof As Profil) As Boolean
			If (prof Is Nothing) Then Throw New ArgumentNullException(NameOf(prof))

			' The scalar is converted with CInt; a result above 0 is the id of a profile that
			' already uses this name.
			Dim IdProfil As Integer = CInt(Data.ProgsDataWorker.NewInstance.ExecuteScalar(CommandType.StoredProcedure, "progs.sp_getexists_AUTH_PROFIL",
																																										New SqlParameter("@IdProfil", prof.IdProfil),
																																										New SqlParameter("@CdApplication", prof.CodeApplication),
																																										New SqlParameter("@NomProfil", prof.NomProfil)))
			Return IdProfil > 0
		End Function
#End Region

	End Class

	<Serializable>
	Public NotInheritable Class ProfilCollection
		Inherits BaseProgsUpdatableDataEntityCollection(Of Profil)

#Region " Constructeurs "
		Private Sub New()
		End Sub
		Private Sub New(ByVal info As Runtime.Serialization.SerializationInfo,
										ByVal context As Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
		End Sub
#End Region

#Region " Eléments de BaseDataEntityCollection "
		<System.Security.SecurityCritical>
		Public Overrides Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo,
																			 ByVal context As Runtime.Serialization.StreamingContext)
			MyBase.GetObjectData(info, context)
		End Sub
#End Region

#Region " Génération de collections "
		''' <summary>
		''' Création d'une nouvelle instance de <see cref="ProfilCollection"/>
		''' </summary>
		''' <returns>Retourne une collection <see cref="ProfilCollection"/> vide</returns>
		Public Shared Function NewInstance() As ProfilCollection
			Return New ProfilCollection
		End Function
		''' <summary>
		''' Création d'une nouvelle instance de <see cref="ProfilCollection"/> à partir d'un <see cref="IEnumerable(Of Profil)"/>
		''' </summary>
		''' <param name="queryResult">Requête Linq issue d'un tableau de <see cref="Profil"/></param>
		''' <returns>Retourne une collection <see cref="ProfilCollection"/> 
		''' contenant les <see cref="Profil"/> issus de la requête passée en paramètre</returns>
		Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of Profil)) As ProfilCollection
			Dim col As ProfilCollection = ProfilCollection.NewInstance
			' InitializeCollection fills the empty collection from the query result.
			col.InitializeCollection(queryResult)
			Return col
		End Function

		Public Shared Function Load() As ProfilCollection
			Return InternalLoad(Nothing)
		End Function
		Public Shared Function Load(ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As ProfilCollection
			Return InternalLoad(handler)
		End Function
		''' <summary>
		''' Charge la liste des <see cref="Profil"/> de l'application
		''' </summary>
		''' <param name="app">Application liée aux profils à charger</param>
		''' <returns>Retourne une collection de <see cref="Profil"/></returns>
		Public Shared Function Load(ByVal app As LordarenApplication) As ProfilCollection
			Return InternalLoad(app, Nothing)
		End Function
		''' <summary>
		''' Charge la liste des <see cref="Profil"/> de l'application
		''' </summary>
		''' <param name="app">Application liée aux profils à charger</param>
		''' <param name="handler">Méthode prenant en charge les messages d'information</param>
		''' <returns>Retourne une collection de <see cref="Profil"/></returns>
		Public Shared Function Load(ByVal app As LordarenApplication,
																ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As ProfilCollection
			Return InternalLoad(app, handler)
		End Function
		''' <summary>
		''' Charge les <see cref="Profil"/> attribués à un utilisateur
		''' </summary>
		Public Shared Function Load(ByVal user As RegisteredUser) As ProfilCollection
			Return InternalLoad(user, Nothing)
		End Function
		''' <summary>
		''' Charge les <see cref="Profil"/> attribués à un utilisateur
		''' </summary>
		''' <param name="handler">Méthode prenant en charge les messages d'information</param>
		Public Shared Function Load(ByVal user As RegisteredUser,
																ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As ProfilCollection
			Return InternalLoad(user, handler)
		End Function
		''' <summary>
		''' Charge les <see cref="Profil"/> attribués à un utilisateur pour une application donnée
		''' </summary>
		Public Shared Function Load(ByVal user As RegisteredUser,
																ByVal app As LordarenApplication) As ProfilCollection
			Return InternalLoad(user, app, Nothing)
		End Function
		''' <summary>
		''' Charge les <see cref="Profil"/> attribués à un utilisateur pour une application donnée
		''' </summary>
		''' <param name="handler">Méthode prenant en charge les messages d'information</param>
		Public Shared Function Load(ByVal user As RegisteredUser,
																ByVal app As LordarenApplication,
																ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As ProfilCollection
			Return InternalLoad(user, app, handler)
		End Function
		''' <summary>
		''' Charge les <see cref="Profil"/> disponibles (non attribués) à un utilisateur 
		''' </summary>
		Public Shared Function LoadDispoForUser(ByVal user As RegisteredUser) As ProfilCollection
			Return InternalLoadDispoForUser(user, Nothing)
		End Function
		''' <summary>
		''' Charge les <see cref="Profil"/> disponibles (non attribués) à un utilisateur 
		''' </summary>
		''' <param name="handler">Méthode prenant en charge les messages d'information</param>
		Public Shared Function LoadDispoForUser(ByVal user As RegisteredUser,
																						ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As ProfilCollection
			Return InternalLoadDispoForUser(user, handler)
		End Function

		''' <summary>
		''' Loads all profiles with no filter; ProfilDictionary.Load relies on this overload.
		''' </summary>
		Private Shared Function InternalLoad(ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As ProfilCollection
			Dim dp As Data.ProgsDataWorker = Data.ProgsDataWorker.NewInstance
			Dim col As ProfilCollection = ProfilCollection.NewInstance
			ConnectDataProcessingEvents(col, dp, handler)
			' The handler is passed both to the event hookup and to GetDataTable.
			Dim dtbl As DataTable = dp.GetDataTable(handler, CommandType.StoredProcedure, "progs.sp_getcol_AUTH_PROFILS_All")
			If (dtbl Is Nothing) Then
				col = Nothing
			Else
				' A Nothing table sets col to Nothing, so callers must check the result; the Fill
				' branch is skipped.
				col.Fill(True, dtbl)
			End If
			' The events are disconnected in both branches, including when col is now Nothing.
			DisconnectDataProcessingEvents(col, dp, handler)
			Return col
		End Function
		''' <summary>
		''' Filters by app.IdApplication and throws ArgumentNullException before any query when app
		''' is Nothing.
		''' </summary>
		Private Shared Function InternalLoad(ByVal app As LordarenApplication,
																				 ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As ProfilCollection
			If (app Is Nothing) Then Throw New ArgumentNullException(NameOf(app))

			Dim dp As Data.ProgsDataWorker = Data.ProgsDataWorker.NewInstance
			Dim col As ProfilCollection = ProfilCollection.NewInstance
			ConnectDataProcessingEvents(col, dp, handler)
			Dim dtbl As DataTable = dp.GetDataTable(handler, CommandType.StoredProcedure, "progs.sp_getcol_AUTH_PROFILS_Application",
																							New SqlParameter("@CdApplication", app.IdApplication))
			If (dtbl Is Nothing) Then
				col = Nothing
			Else
				col.Fill(True, dtbl)
			End If
			DisconnectDataProcessingEvents(col, dp, handler)
			Return col
		End Function
		''' <summary>
		''' Filters by user.IdUser through the user stored procedure and throws on a Nothing user.
		''' </summary>
		Private Shared Function InternalLoad(ByVal user As RegisteredUser,
																				 ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As ProfilCollection
			If (user Is Nothing) Then Throw New ArgumentNullException(NameOf(user))

			Dim dp As Data.ProgsDataWorker = Data.ProgsDataWorker.NewInstance
			Dim col As ProfilCollection = ProfilCollection.NewInstance
			ConnectDataProcessingEvents(col, dp, handler)
			Dim dtbl As DataTable = dp.GetDataTable(handler, CommandType.StoredProcedure, "progs.sp_getcol_AUTH_PROFILS_User",
																							New SqlParameter("@CdUser", user.IdUser))
			If (dtbl Is Nothing) Then
				col = Nothing
			Else
				col.Fill(True, dtbl)
			End If
			DisconnectDataProcessingEvents(col, dp, handler)
			Return col
		End Function
		''' <summary>
		''' Checks both arguments before any query and sends both the user id and the application
		''' id.
		''' </summary>
		Private Shared Function InternalLoad(ByVal user As RegisteredUser,
																				 ByVal app As LordarenApplication,
																				 ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As ProfilCollection
			If (user Is Nothing) Then Throw New ArgumentNullException(NameOf(user))
			If (app Is Nothing) Then Throw New ArgumentNullException(NameOf(app))

			Dim dp As Data.ProgsDataWorker = Data.ProgsDataWorker.NewInstance
			Dim col As ProfilCollection = ProfilCollection.NewInstance
			ConnectDataProcessingEvents(col, dp, handler)
			Dim dtbl As DataTable = dp.GetDataTable(handler, CommandType.StoredProcedure, "progs.sp_getcol_AUTH_PROFILS_UserApplication",
																							New SqlParameter("@CdUser", user.IdUser),
																							New SqlParameter("@CdApplication", app.IdApplication))
			If (dtbl Is Nothing) Then
				col = Nothing
			Else
				col.Fill(True, dtbl)
			End If
			DisconnectDataProcessingEvents(col, dp, handler)
			Return col
		End Function
		''' <summary>
		''' Uses the available-profiles stored procedure with user.IdUser, with the same
		''' Nothing-table and event handling as the other loaders.
		''' </summary>
		Private Shared Function InternalLoadDispoForUser(ByVal user As RegisteredUser,
																										 ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As ProfilCollection
			If (user Is Nothing) Then Throw New ArgumentNullException(NameOf(user))

			Dim dp As Data.ProgsDataWorker = Data.ProgsDataWorker.NewInstance
			Dim col As ProfilCollection = ProfilCollection.NewInstance
			ConnectDataProcessingEvents(col, dp, handler)
			Dim dtbl As DataTable = dp.GetDataTable(handler, CommandType.StoredProcedure, "progs.sp_getcol_AUTH_PROFILS_DisponibleUser",
																							New SqlParameter("@CdUser", user.IdUser))
			If (dtbl Is Nothing) Then
				col = Nothing
			Else
				col.Fill(True, dtbl)
			End If
			DisconnectDataProcessingEvents(col, dp, handler)
			Return col
		End Function
#End Region

	End Class
End Namespace
