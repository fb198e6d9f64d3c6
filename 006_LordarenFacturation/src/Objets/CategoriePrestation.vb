' Holds one category of services owned by an organisation, plus a typed collection of such
' categories, all read and written through stored procedures. A single row fills the fields in
' FillEntityFromDataRow. Saving makes one call to an action procedure with a one-character mode.
' The fast serializer writes and reads the owned fields in a fixed order. A process-wide static
' cache, keyed by organisation and trimmed category code, sits in front of single-category
' lookups: a miss fills it from the database, and a successful save evicts the saved entry. The
' reserved code '[ALL]' marks the all-services category, and validation ties that code to the
' special flag.
#Region "Imports"

Imports System.Collections.Generic
Imports System.Data
Imports System.Data.Common
Imports System.Runtime.Serialization
Imports System.Security
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports GallaTor.UI.Core
Imports Lordaren.Core.Objets
Imports Lordaren.InterServices.Data
Imports Lordaren.InterServices.Objets
Imports Microsoft.Data.SqlClient

#End Region

Namespace Objets

	''' <summary>CATEGORIE DE PRESTATIONS</summary>
	<Serializable()>
	Public NotInheritable Class CategoriePrestation
		Inherits BaseLordarenUpdatableDataEntity
		Implements ICopyable(Of CategoriePrestation)

#Region "Fields"

		''' <summary>
		''' Reserved code of the all-services category. OnValidating rejects it unless the special
		''' flag is set, and the shared lookups and IsToutesPrestations compare against it.
		''' </summary>
		Private Const _CAT_TOUTES_PRESTATIONS As String = "[ALL]"

		''' <summary>
		''' Category code. Together with the organisation code it selects the database row and forms
		''' the cache key built by BuildKey.
		''' </summary>
		Private _IDCategorie As String
		Private _LibCategorie As String
		''' <summary>
		''' Special flag. It must be True whenever the code is the reserved '[ALL]' value, or
		''' validation fails.
		''' </summary>
		Private _EstTypeSpecial As Boolean

        '*** 24/09/2012 Exports comptables vers BELLEMEX ***
        ' Préfixe optionnel utilisé pour identifier la catégorie de prestation à envoyer à Bellemex
        '----------------------------------------------------------------------------------------------------
        Private _PrefixeCategorieBellemex As String

#End Region

#Region "[Construction / Initialisation]"

		''' <summary>
		''' Passes one unlimited rule followed by three rules limited to the attached organisation.
		''' The row constructor repeats the same four, so both creation paths share them.
		''' </summary>
		Public Sub New()
			MyBase.New(RegleAutorisationEntite.AutoriserSansLimite _
			  , RegleAutorisationEntite.AutoriserPourOrganismeRattache _
			  , RegleAutorisationEntite.AutoriserPourOrganismeRattache _
			  , RegleAutorisationEntite.AutoriserPourOrganismeRattache)
		End Sub

		''' <summary>
		''' Used by Load with position 1 to build an entity straight from a procedure row. Row and
		''' position are handed to the base constructor together with the four rules.
		''' </summary>
		Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
			MyBase.New(RegleAutorisationEntite.AutoriserSansLimite _
			  , RegleAutorisationEntite.AutoriserPourOrganismeRattache _
			  , RegleAutorisationEntite.AutoriserPourOrganismeRattache _
			  , RegleAutorisationEntite.AutoriserPourOrganismeRattache _
			  , dRow, rowPosition)
		End Sub

#End Region

#Region "Serialisation / Deserialisation"

		''' <summary>
		''' Deserialization constructor for the runtime serialization pattern. All restoring is left
		''' to the base.
		''' </summary>
		Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
			MyBase.New(info, context)
		End Sub

		<SecurityCritical()> _
		Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)

			MyBase.GetObjectData(info, context)

		End Sub

		''' <summary>
		''' Writes the base data first, then code, label, special flag and prefix.
		''' InternalDeserializeOwnedData must read them in exactly this order, or every later value
		''' is misread.
		''' </summary>
		Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)

			If writer Is Nothing Then Throw New ArgumentNullException("writer")

			MyBase.InternalSerializeOwnedData(writer, context)

			writer.WriteOptimized(_IDCategorie)
			writer.WriteOptimized(_LibCategorie)
			writer.Write(_EstTypeSpecial)

            '*** 24/09/2012 Exports comptables vers BELLEMEX ***
            ' Préfixe optionnel utilisé pour identifier la catégorie de prestation à envoyer à Bellemex
            '-------------------------------------------------------------------------------
            writer.WriteOptimized(_PrefixeCategorieBellemex)

		End Sub

		''' <summary>
		''' Mirrors InternalSerializeOwnedData field by field. Any new field has to be appended at
		''' the same position in both methods.
		''' </summary>
		Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)

			If reader Is Nothing Then Throw New ArgumentNullException("reader")

			MyBase.InternalDeserializeOwnedData(reader, context)

			With reader
				_IDCategorie = .ReadOptimizedString
				_LibCategorie = .ReadOptimizedString
				_EstTypeSpecial = .ReadBoolean

                '*** 24/09/2012 Exports comptables vers BELLEMEX ***
                ' Préfixe optionnel utilisé pour identifier la catégorie de prestation à envoyer à Bellemex
                '-------------------------------------------------------------------------------
                _PrefixeCategorieBellemex = .ReadOptimizedString

			End With

		End Sub

#End Region

#Region "ICopyable support"

		''' <summary>
		''' Casts the base CopyCore result to this type. The DirectCast throws if CopyCore returns
		''' any other type.
		''' </summary>
		Public Function Copy() As CategoriePrestation Implements ICopyable(Of CategoriePrestation).Copy
			Return DirectCast(CopyCore(), CategoriePrestation)
		End Function

#End Region

#Region "DataEntity Implementation"

		''' <summary>
		''' Recharge l'objet à sa dernière version enregistrée.
		''' </summary>
		Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
			Get
				' Queries by the current code and organisation code. If the code was edited after
				' loading, a different row or none comes back.
				Return ReadData(_IDCategorie, Me.CodeOrganisme)
			End Get
		End Property

		Protected Overrides ReadOnly Property UpdateDataWorker() As DBWorker
			Get
				Return InterServicesDataWorker.NewInstance
			End Get
		End Property

		''' <summary>
		''' Sends every field to the action procedure in one call; the one-character mode selects
		''' the operation there. Declared sizes are code 5, organisation 5, label 30 and prefix 5.
		''' </summary>
		Protected Overrides Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean

			Const CST_CSTPROC As String = "dbo.Action_FAC_CATEGORIE_PRESTATIONS"
			Const CST_CSTCODE_MODE As String = "@MODE"
			Const CST_CSTCODE_IDCATEGORIE As String = "@IdCategorie"
			Const CST_CSTCODE_CDORGANISME As String = "@CdOrganisme"
			Const CST_CSTCODE_LIBCATEGORIE As String = "@LibCategorie"
			Const CST_CSTCODE_ESTTYPESPECIALE As String = "@EstTypeSpecial"
            '*** 24/09/2012 Exports comptables vers BELLEMEX ***
            ' Préfixe optionnel utilisé pour identifier la catégorie de prestation à envoyer à Bellemex
            '----------------------------------------------------------------------------------------------------
            Const CST_CSTCODE_PREFIXEBELLEMEX As String = "@PrefixeCategorieBellemex"

			Dim result As Boolean

			Dim modeParam As New SqlParameter(CST_CSTCODE_MODE, SqlDbType.Char, 1)
			Dim idCategorieParam As New SqlParameter(CST_CSTCODE_IDCATEGORIE, SqlDbType.VarChar, 5)
			Dim cdOrganismeParam As New SqlParameter(CST_CSTCODE_CDORGANISME, SqlDbType.Char, 5)
			Dim LibCategorieParam As New SqlParameter(CST_CSTCODE_LIBCATEGORIE, SqlDbType.VarChar, 30)
			Dim estTypeSpecialParam As New SqlParameter(CST_CSTCODE_ESTTYPESPECIALE, SqlDbType.Bit)
            '*** 24/09/2012 Exports comptables vers BELLEMEX ***
            ' Préfixe optionnel utilisé pour identifier la catégorie de prestation à envoyer à Bellemex
            '----------------------------------------------------------------------------------------------------
            Dim PrefixeBellemexParam As New SqlParameter(CST_CSTCODE_PREFIXEBELLEMEX, SqlDbType.VarChar, 5)

			' Every value, including the mode and the Boolean flag, goes through FillParameter
			' before being bound.
			modeParam.Value = FillParameter(mode)
			idCategorieParam.Value = FillParameter(IdCategorie)
			cdOrganismeParam.Value = FillParameter(Me.CodeOrganisme)
			LibCategorieParam.Value = FillParameter(LibelleCategorie)
			estTypeSpecialParam.Value = FillParameter(EstTypeSpecial)

            '*** 24/09/2012 Exports comptables vers BELLEMEX ***
            ' Préfixe optionnel utilisé pour identifier la catégorie de prestation à envoyer à Bellemex
            '----------------------------------------------------------------------------------------------------
            PrefixeBellemexParam.Value = FillParameter(Me.PrefixeCategorieBellemex)

			' With CommandType.StoredProcedure, SqlClient binds these parameters by name, so their
			' order in this call does not matter.
			Dim queryResult = ExecuteNonQuery( _
			  CommandType.StoredProcedure, CST_CSTPROC, _
			  modeParam, idCategorieParam, cdOrganismeParam, LibCategorieParam, estTypeSpecialParam, PrefixeBellemexParam)

			' ProcessEntityWithUpdateResults turns the raw execution result into the success value
			' that this method returns.
			result = ProcessEntityWithUpdateResults(queryResult)

			' Evicts the cached copy for this organisation and code only after a successful save.
			' The next GetCategoriePrestation then reloads from the database instead of returning
			' the old instance.
			If result Then
				CategoriePrestation.ResetDictionary(Me.Organisme, Me.IdCategorie)
			End If

			Return result
		End Function

		''' <summary>
		''' Maps columns by name. DBNull in a text column becomes an empty string through ToString,
		''' while DBNull in EstTypeSpecial makes the Boolean cast throw.
		''' </summary>
		Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)

			If dRow Is Nothing Then Throw New ArgumentNullException("dRow")

			With dRow
				_IDCategorie = .Item("IdCategorie").ToString
				' Writes the organisation code through the base member, which the Shadows property
				' of this class only forwards to.
				MyBase.CodeOrganisme = .Item("CdOrganisme").ToString
				_LibCategorie = .Item("LibCategorie").ToString
				_EstTypeSpecial = CType(.Item("EstTypeSpecial"), Boolean)

                '*** 24/09/2012 Exports comptables vers BELLEMEX ***
                ' Préfixe optionnel utilisé pour identifier la catégorie de prestation à envoyer à Bellemex
                '----------------------------------------------------------------------------------------------------
                _PrefixeCategorieBellemex = .Item("PrefixeCategorieBellemex").ToString

			End With

		End Sub

		''' <summary>
		''' The checks are chained with ElseIf, so only the first failing rule shows a warning and
		''' clears Validated. The uniqueness query runs only for a new entity that passed every
		''' earlier check.
		''' </summary>
		Protected Overrides Sub OnValidating(ByVal e As GallaTor.Objets.Core.ValidatingEventArgs)

			If e Is Nothing Then Throw New ArgumentNullException("e")
			MyBase.OnValidating(e)

			If String.IsNullOrEmpty(Me.CodeOrganisme) Then
				UserMessage.MessageWarning(WarnTitleSaisieIncomplete, _
				  "Le code organisme propiétaire de cette catégorie est obligatoire !")
				e.Validated = False

			ElseIf String.IsNullOrEmpty(_IDCategorie) Then
				UserMessage.MessageWarning(WarnTitleSaisieIncomplete, _
				  "Le code de cette catégorie est obligatoire !")
				e.Validated = False

			ElseIf _IDCategorie = _CAT_TOUTES_PRESTATIONS And _EstTypeSpecial = False Then
				UserMessage.MessageWarning(WarnTitleSaisieNonValide, _
				  "Le code spécial '[ALL]' doit être accompagné de " & _
				  "l'option 'Est spécial' activée !")
				e.Validated = False

			ElseIf String.IsNullOrEmpty(_LibCategorie) Then ' attention ; libellé obligatoire !
				UserMessage.MessageWarning(WarnTitleSaisieIncomplete, _
				  "Le libellé de cette catégorie est obligatoire !")
				e.Validated = False

			ElseIf Me.DataState = GallaTor.Objets.Core.DataState.Creating Then
				' Existence is checked in the database for this organisation and code. A clash is
				' therefore caught while creating, not when the code of an existing category is
				' edited.
				If IdExists(Me.Organisme, Me) Then
					UserMessage.MessageWarning(WarnTitleUidExists, _
					  "Le code '{0}' n'est pas valide car il est déjà utilisé dans une autre catégorie !", _
					  _IDCategorie)
					e.Validated = False
				End If
			End If

		End Sub

		''' <summary>
		''' While EstUtilise is True, deletion is refused with a critical message and False;
		''' otherwise the base Delete decides.
		''' </summary>
		Public Overrides Function Delete() As Boolean

			If Me.EstUtilise Then
				UserMessage.MessageCritical( _
				  WarnTitleSuppressionImpossible, _
				  "La catégorie '{0}' ne peut être supprimée car il y a des prestations rattachées !", _
				  _IDCategorie)
				Return False
			End If

			Return MyBase.Delete()
		End Function

		Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
			Get
				Return Me.IdCategorie
			End Get
		End Property

		Public Overrides ReadOnly Property TypeEntiteMetier() As String
			Get
				Return "Categorie de prestation"
			End Get
		End Property

		''' <summary>
		''' A code change also announces TextIdentifier, because that key is built from the code.
		''' </summary>
		Public Property IdCategorie() As String
			Get
				Return _IDCategorie
			End Get
			Set(ByVal value As String)
				If Not Object.Equals(_IDCategorie, value) Then
					OnPropertyChanging("IdCategorie", "TextIdentifier")
					_IDCategorie = value
					OnPropertyChanged("IdCategorie", "TextIdentifier")
				End If
			End Set
		End Property

		''' <summary>
		''' Same composite form as the cache keys. BuildKey throws when the organisation is Nothing
		''' or the code is empty.
		''' </summary>
		Public ReadOnly Property TextIdentifier() As String
			Get
				Return BuildKey(Me.Organisme, _IDCategorie)
			End Get
		End Property

		''' <summary>
		''' This and CodeOrganisme are Shadows properties that only forward get and set to the base
		''' members.
		''' </summary>
		Public Shadows Property Organisme() As Organisme
			Get
				Return MyBase.Organisme
			End Get
			Set(ByVal value As Organisme)
				MyBase.Organisme = value
			End Set
		End Property

		Public Shadows Property CodeOrganisme() As String
			Get
				Return MyBase.CodeOrganisme
			End Get
			Set(ByVal value As String)
				MyBase.CodeOrganisme = value
			End Set
		End Property

		''' <summary>
		''' Like the other setters, it raises changing and changed only when the value really
		''' differs, so assigning the current label does nothing.
		''' </summary>
		Public Property LibelleCategorie() As String
			Get
				Return _LibCategorie
			End Get
			Set(ByVal value As String)
				If Not Object.Equals(_LibCategorie, value) Then
					OnPropertyChanging("LibelleCategorie")
					_LibCategorie = value
					OnPropertyChanged("LibelleCategorie")
				End If
			End Set
		End Property

		Public Property EstTypeSpecial() As Boolean
			Get
				Return _EstTypeSpecial
			End Get
			Set(ByVal value As Boolean)
				If Not Object.Equals(_EstTypeSpecial, value) Then
					OnPropertyChanging("EstTypeSpecial")
					_EstTypeSpecial = value
					OnPropertyChanged("EstTypeSpecial")
				End If
			End Set
		End Property

        '*** 24/09/2012 Exports comptables vers BELLEMEX ***
        ' Préfixe optionnel utilisé pour identifier la catégorie de prestation à envoyer à Bellemex
        '----------------------------------------------------------------------------------------------------
        Public Property PrefixeCategorieBellemex() As String
            Get
                Return _PrefixeCategorieBellemex
            End Get
            Set(ByVal value As String)
                If Not Object.Equals(_PrefixeCategorieBellemex, value) Then
                    OnPropertyChanging("PrefixeCategorieBellemex")
                    _PrefixeCategorieBellemex = value
                    OnPropertyChanged("PrefixeCategorieBellemex")
                End If
            End Set
        End Property

		''' <summary>
		''' Runs a database query on every read; nothing is cached. Delete depends on it before
		''' removing.
		''' </summary>
		Public ReadOnly Property EstUtilise() As Boolean
			Get
				Return IsUsed(Me.Organisme, Me)
			End Get
		End Property

#End Region

#Region "Méthodes statiques"

		''' <summary>
		''' Fetches one row by code and organisation code. Load treats a Nothing result as "not
		''' found".
		''' </summary>
		Private Overloads Shared Function ReadData(ByVal idCategorie As String, ByVal codeOrganisme As String) As DataRow
			Const CST_CSTPROC As String = "dbo.sp_get_FAC_CATEGORIE_PRESTATIONS"
			Dim dWorker As SqlServerWorker = InterServicesDataWorker.NewInstance
			Return dWorker.GetDataRow(CommandType.StoredProcedure, CST_CSTPROC, _
			  New SqlParameter("@IdCategorie", idCategorie), _
			  New SqlParameter("@CdOrganisme", codeOrganisme))
		End Function

		''' <summary>
		''' Returns Nothing when no row comes back, so UpdateDictionary leaves the cache unchanged
		''' for unknown codes.
		''' </summary>
		Private Overloads Shared Function Load(ByVal idCategorie As String, ByVal codeOrganisme As String) As CategoriePrestation
			Dim rData = ReadData(idCategorie, codeOrganisme)
			If rData Is Nothing Then Return Nothing
			Return New CategoriePrestation(rData, 1)
		End Function

		''' <summary>
		''' Retourne True si la catégorie est utilisée dans au moins une prestataire.
		''' </summary>
		''' <param name="orga">Organisme (obligatoire)</param>
		''' <param name="cat">Catégorie de prestation (obligatoire)</param>
		Public Overloads Shared Function IsUsed(ByVal orga As Organisme, ByVal cat As CategoriePrestation) As Boolean

			If orga Is Nothing Then Throw New ArgumentNullException("orga")
			If cat Is Nothing Then Throw New ArgumentNullException("cat")

			' An empty code short-circuits to False with no query. Otherwise the scalar is cast to
			' Integer, and any count above zero means the category is used.
			If String.IsNullOrEmpty(cat.IdCategorie) Then Return False
			Dim cnt As Integer = CType( _
			  InterServicesDataWorker.NewInstance.ExecuteScalar( _
				CommandType.StoredProcedure, "dbo.sp_getused_FAC_CATEGORIE_PRESTATIONS", _
				New SqlParameter("@CdOrganisme", orga.IdOrganisme), _
				New SqlParameter("@CdCategorie", cat.IdCategorie)), _
			  Integer)

			Return cnt > 0
		End Function

		''' <summary>
		''' Has no empty-code guard, unlike IsUsed. OnValidating reaches this call only after it has
		''' rejected an empty code.
		''' </summary>
		Public Overloads Shared Function IdExists(ByVal orga As Organisme, ByVal cat As CategoriePrestation) As Boolean

			If orga Is Nothing Then Throw New ArgumentNullException("orga")
			If cat Is Nothing Then Throw New ArgumentNullException("cat")

			Dim count As Integer = CType( _
			  InterServicesDataWorker.NewInstance.ExecuteScalar( _
				CommandType.StoredProcedure, _
				"dbo.sp_getexists_FAC_CATEGORIE_PRESTATIONS", _
				New SqlParameter("@CdOrganisme", orga.IdOrganisme), _
				New SqlParameter("@IDCategorie", cat.IdCategorie)), _
			  Integer)

			Return (count > 0)
		End Function

#Region "Gestion du cache"

		''' <summary>
		''' One cache shared by every instance and organisation in the process. Dictionary creates
		''' it lazily, and ResetDictionary() drops it whole.
		''' </summary>
		Private Shared _DicCategorie As CategoriePrestationDictionary

		''' <summary>
		''' Recreates the dictionary on first access after a full reset, so callers never get
		''' Nothing.
		''' </summary>
		Private Shared ReadOnly Property Dictionary() As CategoriePrestationDictionary
			Get
				If _DicCategorie Is Nothing Then
					_DicCategorie = New CategoriePrestationDictionary()
				End If
				Return _DicCategorie
			End Get
		End Property

		''' <summary>Retourne la catégorie TOUTES PRESTATIONS de l'Organisme orga</summary>
		Public Shared Function GetCategorieToutesPrestations(ByVal orga As Organisme) As CategoriePrestation
			' Looks up the reserved '[ALL]' code through the same cached path as any other code.
			Return CategoriePrestation.GetCategoriePrestation(orga, _CAT_TOUTES_PRESTATIONS)
		End Function

		''' <summary>Retourne la catégorie codeCategorie de l'Organisme orga</summary>
		Public Shared Function GetCategoriePrestation(ByVal orga As Organisme, ByVal codeCategorie As String) As CategoriePrestation

			If orga Is Nothing Then Throw New ArgumentNullException("orga")

			If String.IsNullOrEmpty(codeCategorie) Then Return Nothing
			' Example: organisation 'ORG01' with code ' AB ' gives the key 'ORG01¤AB', so codes
			' differing only by outer spaces share one entry.
			Dim tkey = BuildKey(orga, codeCategorie)

			' A hit returns the shared instance itself, so a caller editing it changes what later
			' lookups see. On a miss the database is read once; a code with no row is never
			' cached, so every later miss queries again.
			If Dictionary.ContainsKey(tkey) Then
				Return Dictionary.Item(tkey)
			End If

			UpdateDictionary(orga, codeCategorie, tkey)

			If Dictionary.ContainsKey(tkey) Then
				Return Dictionary.Item(tkey)
			End If

			Return Nothing
		End Function

		''' <summary>Vérifie si la catégorie TOUTES PRESTATIONS existe pour l'Organisme orga</summary>
		Public Shared Function CategorieToutesPrestationsExists(ByVal orga As Organisme) As Boolean
			Return CategoriePrestation.CategoriePrestationExists(orga, _CAT_TOUTES_PRESTATIONS)
		End Function

		''' <summary>Vérifie si la catégorie codeCategorie existe pour l'Organisme orga</summary>
		Public Shared Function CategoriePrestationExists(ByVal orga As Organisme, ByVal codeCategorie As String) As Boolean

			If orga Is Nothing Then Throw New ArgumentNullException("orga")

			If String.IsNullOrEmpty(codeCategorie) Then Return False
			Dim tkey = BuildKey(orga, codeCategorie)

			' Same cache-first path as GetCategoriePrestation. A successful load here also caches
			' the entity, so a later Get with the same key needs no query.
			If Dictionary.ContainsKey(tkey) Then Return True

			UpdateDictionary(orga, codeCategorie, tkey)

			Return Dictionary.ContainsKey(tkey)
		End Function

		''' <summary>
		''' Loads with the code as given and stores under the precomputed key, only when a row was
		''' found. Callers test ContainsKey first, because Dictionary.Add throws on a key already
		''' present.
		''' </summary>
		Private Shared Sub UpdateDictionary(ByVal orga As Organisme, ByVal codeCategorie As String, ByVal tkey As String)
			Dim cat As CategoriePrestation = Load(codeCategorie, orga.IdOrganisme)
			If cat IsNot Nothing Then
				Dictionary.Add(tkey, cat)
			End If
		End Sub

		''' <summary>
		''' The '¤' separator keeps organisation and code apart, and the code is trimmed. Unlike the
		''' public lookups, an empty code throws here, so they test it before calling.
		''' </summary>
		Private Shared Function BuildKey(ByVal orga As Organisme, ByVal codeCategorie As String) As String
			If orga Is Nothing Then Throw New ArgumentNullException("orga")
			If String.IsNullOrEmpty(codeCategorie) Then Throw New ArgumentNullException("codeCategorie")
			Return orga.IdOrganisme & "¤" & codeCategorie.Trim
		End Function

		''' <summary>Reset la RAM de catégories</summary>
		Public Shared Sub ResetDictionary()
			' Drops the whole cache; the next access through Dictionary starts from an empty one.
			_DicCategorie = Nothing
		End Sub

		''' <summary>
		''' Removes a single entry after a save. It does nothing when the cache was never built, the
		''' code is empty or the key is absent.
		''' </summary>
		Private Shared Sub ResetDictionary(ByVal orga As Organisme, ByVal codeCategorie As String)
			If _DicCategorie Is Nothing Then Return
			If orga Is Nothing Then Throw New ArgumentNullException("orga")
			If String.IsNullOrEmpty(codeCategorie) Then Return
			Dim tkey = BuildKey(orga, codeCategorie)
			If _DicCategorie.ContainsKey(tkey) = False Then Return
			_DicCategorie.Remove(tkey)
		End Sub

		''' <summary>
		''' Typed dictionary used as the category cache. Its serialization constructor and
		''' GetObjectData only forward to the framework dictionary.
		''' </summary>
		<Serializable()> _
		Private NotInheritable Class CategoriePrestationDictionary
			Inherits Dictionary(Of String, CategoriePrestation)

			Public Sub New()
			End Sub

			Public Sub New(ByVal queryResult As IEnumerable(Of CategoriePrestation))
				For Each cat As CategoriePrestation In queryResult
					MyBase.Add(cat.IdCategorie, cat)
				Next
			End Sub

			Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
				MyBase.New(info, context)
			End Sub

			<SecurityCritical()> _
			Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
				MyBase.GetObjectData(info, context)
			End Sub

		End Class

#End Region

#Region "Helper Methods"

		''' <summary>Retourne TRUE si la categorie specifiee est la categorie '(TOUTES PRESTATIONS)'</summary>
		Public Shared Function IsToutesPrestations(ByVal cat As CategoriePrestation) As Boolean
			' Nothing is never the all-services category. Otherwise the code is compared to the
			' reserved value with VB string equality, without trimming.
			If cat Is Nothing Then Return False
			Return cat.IdCategorie = _CAT_TOUTES_PRESTATIONS
		End Function

#End Region

#End Region

	End Class

	''' <summary>Collection de CategoriePrestation fortement typée.</summary>
	<Serializable()> _
	Public NotInheritable Class CategoriePrestationCollection
		Inherits BaseUpdatableDataEntityCollection(Of CategoriePrestation)

#Region "[Construction / Initialisation]"

		''' <summary>
		''' Private, so instances are created only through NewInstance.
		''' </summary>
		Private Sub New()
		End Sub

#End Region

#Region "DataEntityCollectionBase Implementation"

		Protected Overrides ReadOnly Property UpdateDataWorker() As DBWorker
			Get
				Return InterServicesDataWorker.NewInstance
			End Get
		End Property

#End Region

#Region "Serialisation / Deserialisation"

		Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
			MyBase.New(info, context)
		End Sub

		<SecurityCritical()> _
		Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
			MyBase.GetObjectData(info, context)
		End Sub

#End Region

#Region "[Méthodes statiques]"

		Public Shared Function NewInstance() As CategoriePrestationCollection
			Return New CategoriePrestationCollection()
		End Function

		''' <summary>
		''' Builds a collection from entities already in memory through the base
		''' InitializeCollection, with no database query.
		''' </summary>
		Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of CategoriePrestation)) As CategoriePrestationCollection
			Dim col As CategoriePrestationCollection = NewInstance()
			col.InitializeCollection(queryResult)
			Return col
		End Function

		''' <summary>Renvoi toutes les catégories</summary>
		''' <param name="bWithTypeSpecial">Si True, renvoi la categorie de type special '[ALL]'</param>
		Public Shared Function Load(ByVal bWithTypeSpecial As Boolean) As CategoriePrestationCollection
			' The flag is sent to the procedure as @WithSpecial, which decides whether the '[ALL]'
			' category is returned.
			Return LoadAll(bWithTypeSpecial, Nothing)
		End Function

		''' <summary>Renvoi toutes les catégories</summary>
		''' <param name="bWithTypeSpecial">Si True, renvoi la categorie de type special '[ALL]'</param>
		''' <param name="handler">Evènement de traitement de données à connecter</param>
		Public Shared Function Load(ByVal bWithTypeSpecial As Boolean, _
		  ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CategoriePrestationCollection
			Return LoadAll(bWithTypeSpecial, handler)
		End Function

		''' <summary>Renvoi les catégories de l'Organisme 'orga'</summary>
		''' <param name="orga">Organisme</param>
		''' <param name="bWithTypeSpecial">Si True, renvoi la categorie de type special '[ALL]'</param>
		Public Shared Function Load(ByVal orga As Organisme, _
		  ByVal bWithTypeSpecial As Boolean) As CategoriePrestationCollection

			If orga Is Nothing Then Throw New ArgumentNullException("orga")

			Return LoadOrganisme(orga, bWithTypeSpecial, Nothing)
		End Function

		''' <summary>Renvoi les catégories de l'Organisme 'orga'</summary>
		''' <param name="orga">Organisme</param>
		''' <param name="bWithTypeSpecial">Si True, renvoi la categorie de type special '[ALL]'</param>
		''' <param name="handler">Evènement de traitement de données à connecter</param>
		Public Shared Function Load(ByVal orga As Organisme, _
		  ByVal bWithTypeSpecial As Boolean, _
		  ByVal handler As EventHandler(Of DataProcessingEventArgs)) _
		  As CategoriePrestationCollection

			If orga Is Nothing Then Throw New ArgumentNullException("orga")

			Return LoadOrganisme(orga, bWithTypeSpecial, handler)
		End Function

		''' <summary>
		''' The handler is connected to both the collection and the worker before the query and
		''' disconnected after it, so events reach it only during this load. A Nothing table yields
		''' Nothing rather than an empty collection.
		''' </summary>
		Private Shared Function LoadAll(ByVal bWithTypeSpecial As Boolean, _
		  ByVal handler As EventHandler(Of DataProcessingEventArgs)) _
		  As CategoriePrestationCollection

			Const CST_CSTPROC As String = "dbo.sp_getcol_FAC_CATEGORIE_PRESTATIONS_All"
			Dim dworker As InterServicesDataWorker = InterServicesDataWorker.NewInstance
			Dim col As CategoriePrestationCollection = CategoriePrestationCollection.NewInstance
			ConnectDataProcessingEvents(col, dworker, handler)

			Dim dTable As DataTable = dworker.GetDataTable(handler, _
			  CommandType.StoredProcedure, CST_CSTPROC, _
			  New SqlParameter("@WithSpecial", bWithTypeSpecial))

			If dTable Is Nothing Then
				col = Nothing
			Else
				col.Fill(True, False, dTable)
			End If

			DisconnectDataProcessingEvents(col, dworker, handler)

			Return col
		End Function

		''' <summary>
		''' Same flow as LoadAll, but filtered by organisation code through a separate procedure.
		''' The null check repeats the public overloads' guard.
		''' </summary>
		Private Shared Function LoadOrganisme(ByVal orga As Organisme, _
		  ByVal bWithTypeSpecial As Boolean, _
		  ByVal handler As EventHandler(Of DataProcessingEventArgs)) _
		  As CategoriePrestationCollection

			If orga Is Nothing Then Throw New ArgumentNullException("orga")

			Const CST_CSTPROC As String = "dbo.sp_getcol_FAC_CATEGORIE_PRESTATIONS_Organisme"

			Dim dworker As InterServicesDataWorker = InterServicesDataWorker.NewInstance
			Dim col As CategoriePrestationCollection = CategoriePrestationCollection.NewInstance
			ConnectDataProcessingEvents(col, dworker, handler)

			Dim dTable As DataTable = dworker.GetDataTable(handler, _
			  CommandType.StoredProcedure, CST_CSTPROC, _
			  New SqlParameter("@CdOrganisme", orga.IdOrganisme), _
			  New SqlParameter("@WithSpecial", bWithTypeSpecial))

			If dTable Is Nothing Then
				col = Nothing
			Else
				col.Fill(True, False, dTable)
			End If

			DisconnectDataProcessingEvents(col, dworker, handler)

			Return col
		End Function

#End Region

	End Class

End Namespace
