Option Strict On
Option Explicit On
Option Infer Off

Imports System
Imports System.ComponentModel
Imports System.Diagnostics.CodeAnalysis
Imports Microsoft.Data.SqlClient
Imports Lordaren.Core
Imports Lordaren.InterServices.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Core.SqlServer
Imports GallaTor.UI.Core


Namespace Objets

''' <summary>Classe représentant la table de liaison entre les types d'articlles comptables et les types de cotisation</summary>
<Serializable> _
Public NotInheritable Class TypeCotisationArticle
	Inherits SqlServerUpdatableDataEntity
	Implements ICopyable(Of TypeCotisationArticle)

#Region " VARIABLES "

	''' <summary>Code interne du type de cotisation</summary>
	Private _CdTypeCotisation As Integer
	''' <summary>Code interne du mode de décompte des articles</summary>
	Private _ModeDecompte As RefFacturationDivers
	''' <summary>Code interne du tarif article lié à ce type de cotisation</summary>
	Private _CdTarifArticle As Integer
	''' <summary>Quantité fixe associée</summary>
	Private _QuantiteFixe As Decimal
	''' <summary>Indique si le type de cotisation est facultatif</summary>
	Private _Facultatif As Boolean
	''' <summary>Indique si le type de cotisation facultatif doit être activé par défaut lors de la créationd ¿un type de cotisation locale</summary>
	Private _FacultatifActive As Boolean

	''' <summary>Indique si le tarif de l'article lié a bien été chargé par rapport à sa clé étrangère</summary>
	Private _Loaded_TarifArticle As Boolean
	''' <summary>Tarif de l'article lié à ce type de cotisation</summary>
	Private _TarifArticle As TarifArticle

	''' <summary>Indique si le type de cotisation a bien été chargé par rapport à sa clé étrangère</summary>
	<NonSerialized()> _
	Private _Loaded_TypeCotisation As Boolean
	''' <summary>Type de cotisation lié</summary>
	<NonSerialized()> _
	Private _TypeCotisation As TypeCotisation

#End Region

#Region " CONSTRUCTEURS "

	''' <summary>Constructeur pour création d'un nouvel type de cotisation article</summary>
	Public Sub New()
		MyBase.New()
	End Sub

	''' <summary>Constructeur pour chargement depuis une base de données</summary>
	''' <param name="dRow">Table de données ADO.Net ayant chargé les données</param>
	''' <param name="rowPosition">Position de la ligne de données à considérer dans la table de données ci-dessus</param>
	Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
		MyBase.New(dRow, rowPosition)
	End Sub

	''' <summary>Constructeur pour désérialisation</summary>
	''' <param name="info">Informations de sérialisation</param>
	''' <param name="context">Le contexte source de la sérialisation</param>
	''' <remarks>Ce constructeur doit impérativement être déclaré s'il n'est pas marqué dans la classe de base</remarks>
	Private Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
		MyBase.New(info, context)
	End Sub

	''' <summary>Constructeur pour création d'un nouvel type de cotisation pour un type de cotisation donné</summary>
	''' <param name="typeCotis">Type de cotisation pour lequel l'article de cotisation est créé</param>
	Friend Sub New(ByVal typeCotis As TypeCotisation)
		MyBase.New()

		If typeCotis Is Nothing Then Throw New ArgumentNullException("typeCotis")
		' Marking the link as loaded keeps LoadRelatedTypeCotisation from replacing the passed
		' instance with a database lookup by code.
		_TypeCotisation = typeCotis
		_CdTypeCotisation = typeCotis.IdTypeCotisation
		_Loaded_TypeCotisation = True
	End Sub

#End Region

#Region " SÉRIALISATION "

	''' <summary>
	''' Fonction sérialisant le corps de l'objet pour désérialisation
	''' </summary>
	''' <param name="info">Informations de sérialisation</param>
	''' <param name="context">Le contexte source de la sérialisation</param>
	<System.Security.SecurityCritical()> _
	Public Overrides Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
		MyBase.GetObjectData(info, context)
	End Sub

	''' <summary>
	''' Fonction sérialisant le corps de l'objet pour désérialisation
	''' </summary>
	''' <param name="writer">Writer dans lequel sérialiser</param>
	''' <param name="context">Le contexte source de la sérialisation</param>
	Protected Overrides Sub InternalSerializeOwnedData(writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
		If writer Is Nothing Then Throw New ArgumentNullException("writer")
		MyBase.InternalSerializeOwnedData(writer, context)

		' The write order and the Optimized or plain encoding of each field must match
		' InternalDeserializeOwnedData exactly, or every later field is read at the wrong offset.
		writer.WriteOptimized(_CdTypeCotisation)
		writer.WriteObject(_ModeDecompte)
		writer.WriteOptimized(_CdTarifArticle)
		writer.WriteOptimized(_QuantiteFixe)
		writer.Write(_Facultatif)
		writer.Write(_FacultatifActive)
		writer.Write(_Loaded_TarifArticle)
		' The tariff and its loaded flag travel with the object. The linked TypeCotisation does
		' not, because its fields are NonSerialized, and it is looked up again from
		' _CdTypeCotisation after deserialization.
		writer.WriteObject(_TarifArticle)
	End Sub

	''' <summary>
	''' Procédure désérialisant le corps de l'objet
	''' </summary>
	''' <param name="reader">Reader dans lequel lire les informations sérialisées</param>
	''' <param name="context">Le contexte source de la sérialisation</param>
	Protected Overrides Sub InternalDeserializeOwnedData(reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)
		If reader Is Nothing Then Throw New ArgumentNullException("reader")
		MyBase.InternalDeserializeOwnedData(reader, context)

		With reader
			' Fields are read back in exactly the order and encoding they were written in
			' InternalSerializeOwnedData, so any field added, removed or reordered there must be
			' changed here the same way.
			_CdTypeCotisation = .ReadOptimizedInt32
			_ModeDecompte = CType(.ReadObject, RefFacturationDivers)
			_CdTarifArticle = .ReadOptimizedInt32
			_QuantiteFixe = .ReadOptimizedDecimal
			_Facultatif = .ReadBoolean
			_FacultatifActive = .ReadBoolean
			_Loaded_TarifArticle = .ReadBoolean
			' After this, _Loaded_TypeCotisation is reset, because _TypeCotisation is not
			' serialized and would otherwise stay Nothing while marked as loaded.
			_TarifArticle = CType(.ReadObject, TarifArticle)
		End With
		'On doit tout recharger
		_Loaded_TypeCotisation = False
	End Sub

#End Region

#Region " CLONAGE "

	''' <summary>Copie l'article actuel dans un nouvel article</summary>
	''' <returns>Une copie de cet article</returns>
	Public Shadows Function Copy() As TypeCotisationArticle Implements GallaTor.Objets.Core.ICopyable(Of TypeCotisationArticle).Copy
		' Shadows gives a typed result over the base CopyCore.
		Return CType(MyBase.CopyCore, TypeCotisationArticle)
	End Function

#End Region

#Region " ABSTRACTION COUCHE DONNEES "

	''' <summary>Ligne de données rechargée depuis la base pour cet objet</summary>
	Protected Overrides ReadOnly Property ReloadDataRow() As System.Data.DataRow
		Get
			' The reload uses the current primary key, so it only makes sense after the object has
			' been saved or loaded.
			Return TypeCotisationArticle.ReadData(IdTypeCotisationArticle)
		End Get
	End Property

	''' <summary>Doit retourner une instance du DBWorker à utiliser pour modifier la base de données.</summary>
	Protected Overrides ReadOnly Property UpdateDataWorker() As GallaTor.Data.DBWorker
		Get
			Return InterServicesDataWorker.NewInstance
		End Get
	End Property

	''' <summary>Remplit l'objet depuis la table de données spécifiée, à la ligne spécifiée</summary>
	''' <param name="dRow">Table de données ADO.Net source des informations</param>
	''' <param name="rowPosition">Position de la ligne de données à considérer dans la table de données ci-dessus</param>
	Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As System.Data.DataRow, ByVal rowPosition As Integer)
		If dRow Is Nothing Then Throw New ArgumentNullException("dRow")

		Dim ModeDecompteDico As DictionarySpecialized.CotisationModeDecompteDictionary = DictionarySpecialized.CotisationModeDecompteDictionary.NewInstance
		SetObjectDatabasePrimaryKeyValue(CInt(dRow.Item("IdTypeCotisationArticle")))
		_CdTypeCotisation = CInt(dRow.Item("CdTypeCotisation"))
		' The stored code is trimmed before the lookup, so surrounding spaces do not cause a
		' dictionary miss.
		_ModeDecompte = ModeDecompteDico.Item(dRow.Item("ModeDecompte").ToString().Trim())
		' A database NULL becomes 0, which validation reads as "no tariff" or "no fixed quantity".
		_CdTarifArticle = If(dRow.IsNull("CdTarifArticle"), 0, CInt(dRow.Item("CdTarifArticle")))
		_QuantiteFixe = If(dRow.IsNull("QuantiteFixe"), 0, CDec(dRow.Item("QuantiteFixe")))
		_Facultatif = CBool(dRow.Item("Facultatif"))
		_FacultatifActive = CBool(dRow.Item("FacultatifActive"))

		' Both links are marked unloaded, so they are fetched lazily from the codes just read
		' rather than kept from earlier data.
		_Loaded_TypeCotisation = False
		_Loaded_TarifArticle = False
	End Sub

	''' <summary>Sauvegarder en base cette entité métier</summary>
	Protected Overrides Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean
		Dim pIdTypeCotisationArticle As New SqlParameter("@IdTypeCotisationArticle", SqlDbType.Int) With {.Direction = ParameterDirection.InputOutput, .Value = If(mode = ModeInsert, DBNull.Value, FillParameter(Me.IdTypeCotisationArticle))}
		Dim qr As GallaTor.Data.QueryResult = ExecuteNonQuery(CommandType.StoredProcedure, "dbo.Action_FAC_TYPE_COTIS_ARTICLES",
			New SqlParameter("@MODE", SqlDbType.Char, 1) With {.Value = FillParameter(mode)},
			pIdTypeCotisationArticle,
			New SqlParameter("@CdTypeCotisation", SqlDbType.Int) With {.Value = FillParameter(Me._CdTypeCotisation)},
			New SqlParameter("@ModeDecompte", SqlDbType.VarChar, 4) With {.Value = FillParameter(Me.CodeModeDecompte)},
			New SqlParameter("@CdTarifArticle", SqlDbType.Int) With {.Value = If(Me._CdTarifArticle = 0, DBNull.Value, CObj(Me._CdTarifArticle))},
			New SqlParameter("@QuantiteFixe", SqlDbType.Decimal) With {.Precision = 9, .Scale = 3, .Value = FillParameter(Me._QuantiteFixe)},
			New SqlParameter("@Facultatif", SqlDbType.Bit) With {.Value = FillParameter(Me._Facultatif)},
			New SqlParameter("@FacultatifActive", SqlDbType.Bit) With {.Value = FillParameter(Me._FacultatifActive)})
		Dim success As Boolean = ProcessEntityWithUpdateResults(qr)
		' Sur une insertion, la procédure rend la clé créée.
		If success AndAlso mode = ModeInsert Then SetObjectDatabasePrimaryKeyValue(CInt(pIdTypeCotisationArticle.Value))
		Return success
	End Function

	''' <summary>
	''' Validate entity by checking all its mandatory members and their values
	''' </summary>
	Protected Overrides Sub OnValidating(ByVal e As GallaTor.Objets.Core.ValidatingEventArgs)
		If e Is Nothing Then Throw New ArgumentNullException("e")
		MyBase.OnValidating(e)
		' Checks stop at the first failure, so the user sees one warning per validation.
		If _CdTypeCotisation = 0 Then
			UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le type de cotisation pour cet article est obligatoire !")
			e.Validated = False
			Exit Sub
		End If
		' This check must stay before ModeDecompteAvecTarifsMultiples, which reads
		' _ModeDecompte.ValRef with no Nothing check.
		If _ModeDecompte Is Nothing Then
			UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le mode de décompte pour cet article est obligatoire !")
			e.Validated = False
			Exit Sub
		End If

		' Multi-tariff modes (CVOV, CIMF) must have no tariff (code 0) and no fixed quantity. All
		' other modes must have a tariff.
		If Not Me.ModeDecompteAvecTarifsMultiples Then
			If _CdTarifArticle = 0 Then
				UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le tarif pour cet article est obligatoire !")
				e.Validated = False
				Exit Sub
			End If
		Else
			If _CdTarifArticle <> 0 Then
				UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Aucun tarif ne doit être défini pour cet article !")
				e.Validated = False
				Exit Sub
			End If
			If _QuantiteFixe > 0 Then
				UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Auncune quantité fixe ne doit être définie pour un mode de décompte en lien avec des articles multiples !")
				e.Validated = False
				Exit Sub
			End If
		End If

		' Default activation is only allowed on an optional article. Facultatif False with
		' FacultatifActive True is rejected.
		If Not _Facultatif And _FacultatifActive Then
			UserMessage.MessageWarning(WarnTitleSaisieNonValide, "Cet article n'est pas facultatif et ne peut donc être activé par défaut !")
			e.Validated = False
			Exit Sub
		End If

		' The fixed quantity must agree with the mode. For example, a mode starting with "FI" and
		' quantity 0 is rejected, and a mode not starting with "FI" and quantity 2.5 is also
		' rejected. This check is skipped once the deletion has been done.
		If Me.DataState <> DataState.SuppressionEffectuee Then
			If Me.ModeDecompteEstFixe And _QuantiteFixe <= 0 Then
				UserMessage.MessageWarning(WarnTitleSaisieNonValide, "Le mode de décompte choisi <{0}> requiert une quantité fixe !", _ModeDecompte.LibRef)
				e.Validated = False : Exit Sub
			ElseIf Not Me.ModeDecompteEstFixe And _QuantiteFixe > 0 Then
				UserMessage.MessageWarning(WarnTitleSaisieNonValide, "Le mode de décompte choisi <{0}> ne gère pas de quantité fixe alors que vous en avez défini une !", _ModeDecompte.LibRef)
				e.Validated = False : Exit Sub
			End If
		End If
	End Sub

#End Region

#Region " PROPRIÉTÉS "

	Public Overrides ReadOnly Property IdentiteEntiteMetier As String
		Get
			' The business identity is the primary key written as an invariant-culture number.
			Return IdTypeCotisationArticle.ToNumberInvariantString
		End Get
	End Property

	Public Overrides ReadOnly Property TypeEntiteMetier As String
		Get
			Return "Article de cotisation"
		End Get
	End Property

	''' <summary>Code interne de ce type de cotisation</summary>
	Public ReadOnly Property IdTypeCotisationArticle() As Integer
		Get
			Return CType(Me.DatabasePrimaryKeyValue, Integer)
		End Get
	End Property

	''' <summary>Code interne du type de cotisation auquel s'applique cet article</summary>
	Public ReadOnly Property CodeTypeCotisation() As Integer
		Get
			Return _CdTypeCotisation
		End Get
	End Property

	''' <summary>Préparation d'une propriété permettant d'accéder au type de cotisation lié</summary>
	''' <value>Le type de cotisation lié à cet article</value>
	''' <returns>Le type de cotisation lié</returns>
	Public Property TypeCotisation() As TypeCotisation
		Get
			LoadRelatedTypeCotisation()
			Return _TypeCotisation
		End Get
		Set(ByVal value As TypeCotisation)
			' Loading first makes the comparison use the real linked object rather than an
			' unloaded Nothing.
			LoadRelatedTypeCotisation()
			If Not Object.Equals(_TypeCotisation, value) Then
				OnPropertyChanging("TypeCotisation")
				_TypeCotisation = value
				_Loaded_TypeCotisation = True
				OnPropertyChanged("TypeCotisation")
			End If
			' The code always follows the object. Nothing gives code 0, which validation rejects.
			Dim newCdTypeCotisation As Integer = If(_TypeCotisation Is Nothing, 0, _TypeCotisation.IdTypeCotisation)
			If Not Object.Equals(_CdTypeCotisation, newCdTypeCotisation) Then
				OnPropertyChanging("CodeTypeCotisation")
				_CdTypeCotisation = newCdTypeCotisation
				OnPropertyChanged("CodeTypeCotisation")
			End If
		End Set
	End Property

#Region " MODE DE DÉCOMPTE "

	''' <summary>
	''' Retourne une valeur indiquant que le mode de décompte courant est un mode fixe ("Fixed")
	''' </summary>
	Public ReadOnly Property ModeDecompteEstFixe As Boolean
		Get
			' Any code starting with "FI" counts as fixed, so FIRT, FIBF and FIOF are both fixed
			' and CVO modes.
			Return _ModeDecompte IsNot Nothing AndAlso _ModeDecompte.ValRef.StartsWith("FI", StringComparison.Ordinal)
		End Get
	End Property

	''' <summary>
	''' Retourne une valeur indiquant que le mode de décompte courant est un mode lié aux CVO ("CVO...")
	''' </summary>
	Public ReadOnly Property ModeDecompteEstCvo As Boolean
		Get
			If _ModeDecompte Is Nothing Then
				Return False
			Else
				Select Case _ModeDecompte.ValRef
					Case "FIRT", "CVOB", "CVOO", "CVOC", "CVOV", "FIBF", "FIOF", "CICE", "CICR", "CIOE", "CIOR", "CIMF"
						Return True
					Case Else
						Return False
				End Select
			End If
		End Get
	End Property

	''' <summary>
	''' Retourne une valeur indiquant que le mode de décompte courant gère des tarifs multiples
	''' </summary>
	Public ReadOnly Property ModeDecompteAvecTarifsMultiples As Boolean
		Get
			Dim reponse As Boolean

			' This reads ValRef with no Nothing check, so callers must make sure a mode is set
			' first.
			Select Case _ModeDecompte.ValRef
				Case "CVOV", "CIMF"
					reponse = True
				Case Else
					reponse = False
			End Select

			Return reponse
		End Get
	End Property

	''' <summary>Code explicite et interne pour le mode de décompte lié à cet article de cotisation</summary>
	Public Property CodeModeDecompte() As String
		Get
			Return If(_ModeDecompte IsNot Nothing, _ModeDecompte.ValRef, String.Empty)
		End Get
		Set(ByVal value As String)
			' Nothing or an empty string clears the mode. A code not found in the dictionary is
			' ignored, and the current mode is kept.
			If Not Object.Equals(Me.CodeModeDecompte, value) Then
				If String.IsNullOrEmpty(value) Then
					OnPropertyChanging("ModeDecompte", "ModeDecompteEstFixe", "ModeDecompteEstCvo", "ModeDecompteAvecTarifsMultiples")
					_ModeDecompte = Nothing
					OnPropertyChanged("ModeDecompte", "ModeDecompteEstFixe", "ModeDecompteEstCvo", "ModeDecompteAvecTarifsMultiples")
				Else
					Dim ModeDecompteDico As DictionarySpecialized.CotisationModeDecompteDictionary = DictionarySpecialized.CotisationModeDecompteDictionary.NewInstance
					If ModeDecompteDico.ContainsKey(value) Then
						OnPropertyChanging("ModeDecompte", "ModeDecompteEstFixe", "ModeDecompteEstCvo", "ModeDecompteAvecTarifsMultiples")
						_ModeDecompte = ModeDecompteDico.Item(value)
						OnPropertyChanged("ModeDecompte", "ModeDecompteEstFixe", "ModeDecompteEstCvo", "ModeDecompteAvecTarifsMultiples")
					End If
				End If
			End If
		End Set
	End Property

	Public Property ModeDecompte() As RefFacturationDivers
		Get
			Return _ModeDecompte
		End Get
		Set(ByVal value As RefFacturationDivers)
			If Not Object.Equals(_ModeDecompte, value) Then
				OnPropertyChanging("CodeModeDecompte", "ModeDecompteEstFixe", "ModeDecompteEstCvo", "ModeDecompteAvecTarifsMultiples")
				_ModeDecompte = value
				OnPropertyChanged("CodeModeDecompte", "ModeDecompteEstFixe", "ModeDecompteEstCvo", "ModeDecompteAvecTarifsMultiples")
			End If
		End Set
	End Property

#End Region

#Region " TARIF DE L'ARTICLE "

	''' <summary>Tarif HT unitaire de l'article de cotisation</summary>
	Public ReadOnly Property TarifMontantHT As Decimal
		Get
			LoadRelatedTarifArticle()

			' With no linked tariff the amount is 0, not an error.
			Return If(_TarifArticle IsNot Nothing, _TarifArticle.MontantUnitHT, 0)
		End Get
	End Property

	''' <summary>Code interne du tarif article lié au type de cotisation donné</summary>
	Public Property CodeTarifArticle() As Integer
		Get
			Return _CdTarifArticle
		End Get
		Set(ByVal value As Integer)
			If Not Object.Equals(_CdTarifArticle, value) Then
				' Clearing marks the tariff as loaded, so no lookup is made for code 0.
				If value = 0 Then
					OnPropertyChanging("TarifArticle", "TarifMontantHT")
					_TarifArticle = Nothing : _CdTarifArticle = 0 : _Loaded_TarifArticle = True
					OnPropertyChanged("TarifArticle", "TarifMontantHT")
				Else
					' An id with no matching tariff is ignored, and the previous tariff and code
					' are kept.
					If TarifArticle.TarifArticleExists(value) Then
						OnPropertyChanging("TarifArticle", "TarifMontantHT")
						_TarifArticle = TarifArticle.GetTarifArticle(value)
						' The code is taken from the loaded tariff, so the code and the object
						' stay consistent.
						_CdTarifArticle = _TarifArticle.IdTarifArticle
						_Loaded_TarifArticle = True
						OnPropertyChanged("TarifArticle", "TarifMontantHT")
					End If
				End If
			End If
		End Set
	End Property

	''' <summary>Préparation d'une propriété permettant d'accéder à l'article lié</summary>
	''' <value>Le tarif de l'article lié à ce type de cotisation</value>
	''' <returns>Le tarif de l'article lié</returns>
	Public Property TarifArticle() As TarifArticle
		Get
			LoadRelatedTarifArticle()
			Return _TarifArticle
		End Get
		Set(ByVal value As TarifArticle)
			' The tariff is loaded before the comparison, for the same reason as in the
			' TypeCotisation setter.
			LoadRelatedTarifArticle()
			If Not Object.Equals(_TarifArticle, value) Then
				OnPropertyChanging("CodeTarifArticle", "TarifMontantHT")
				_TarifArticle = value
				' Nothing gives code 0, the same value the CodeTarifArticle setter uses for "no
				' tariff".
				_CdTarifArticle = If(value Is Nothing, 0, value.IdTarifArticle)
				_Loaded_TarifArticle = True
				OnPropertyChanged("CodeTarifArticle", "TarifMontantHT")
			End If
		End Set
	End Property

#End Region

#Region " QUANTITÉ FIXE POUR LE DÉCOMPTE "

	''' <summary>Quantité fixe associée à cet article si aucune autre calculée n'existe</summary>
	Public Property QuantiteFixe() As Decimal
		Get
			Return _QuantiteFixe
		End Get
		Set(ByVal value As Decimal)
			' Decimal equality compares values, so setting 1.00 over 1.0 raises no change
			' notification.
			If Not Object.Equals(_QuantiteFixe, value) Then
				OnPropertyChanging("QuantiteFixe")
				_QuantiteFixe = value
				OnPropertyChanged("QuantiteFixe")
			End If
		End Set
	End Property

#End Region

#Region " ACTIVATION PAR DÉFAUT (ARTICLES FACULTATIFS) "

	''' <summary>Indique que le type de cotisation est facultatif</summary>
	Public Property Facultatif() As Boolean
		Get
			Return _Facultatif
		End Get
		Set(ByVal value As Boolean)
			If Not Object.Equals(_Facultatif, value) Then
				OnPropertyChanging("Facultatif")
				_Facultatif = value
				OnPropertyChanged("Facultatif")
			End If
		End Set
	End Property

	''' <summary>Indique que le type de cotisation doit être activé par défaut (case cochée) lors de la créationd ¿un type de cotisation locale</summary>
	Public Property FacultatifActiveDefaut() As Boolean
		Get
			Return _FacultatifActive
		End Get
		Set(ByVal value As Boolean)
			If Not Object.Equals(_FacultatifActive, value) Then
				OnPropertyChanging("FacultatifActiveDefaut")
				_FacultatifActive = value
				OnPropertyChanged("FacultatifActiveDefaut")
			End If
		End Set
	End Property

#End Region


#End Region

#Region " CHARGEMENTS DES CLÉS ÉTRANGÈRES "

	''' <summary>Charge (si nécessaire) le type de cotisation lié</summary>
	Private Sub LoadRelatedTypeCotisation()
		If Not _Loaded_TypeCotisation Then
			_TypeCotisation = TypeCotisation.GetTypeCotisation(_CdTypeCotisation)
			_Loaded_TypeCotisation = True
		End If
	End Sub

	''' <summary>Charge (si nécessaire) le tarif article associé à cette cotisation</summary>
	Private Sub LoadRelatedTarifArticle()
		If Not _Loaded_TarifArticle Then
			_TarifArticle = TarifArticle.GetTarifArticle(_CdTarifArticle)
			_Loaded_TarifArticle = True
		End If
	End Sub

#End Region

#Region " MÉTHODES DE CHARGEMENT "

	Private Shared Function ReadData(ByVal idTypeCotisArticle As Integer) As System.Data.DataRow
		Return InterServicesDataWorker.NewInstance.GetDataRow(CommandType.StoredProcedure, "dbo.sp_get_FAC_TYPE_COTIS_ARTICLES", _
			New SqlParameter("@IdTypeCotisationArticle", idTypeCotisArticle))
	End Function

	''' <summary>Charge depuis la base de données un type de cotisation</summary>
	''' <param name="idTypeCotisArticle">Code interne du type de cotisation lié</param>
	''' <returns>L'objet chargé si possible, ou Nothing si aucun type de cotisation ne correspond aux critères spécifiés</returns>
	Public Shared Function Load(ByVal idTypeCotisArticle As Integer) As TypeCotisationArticle
		' Ids of zero or below return Nothing without querying the database.
		If idTypeCotisArticle > 0 Then
			Dim dRow As DataRow = ReadData(idTypeCotisArticle)
			' A missing row returns Nothing rather than an empty object.
			Return If(dRow Is Nothing, Nothing, New TypeCotisationArticle(dRow, 1))
		Else
			Return Nothing
		End If
	End Function

#End Region

End Class

End Namespace
