' Holds one headcount category: a short and a long label, an age range, a sex code, a production
' type, an animal type and an extraction mode. An instance is filled from a database row that a
' stored procedure returns by id, and it round-trips through the fast serializer, which writes and
' reads the fields in a fixed order. Property setters raise changing and changed notifications
' only when the value really differs. OnValidating rejects incomplete input one rule at a time. A
' shared dictionary keyed by id is built on first lookup and then reused.
Imports GallaTor
Imports GallaTor.Objets.Core
Imports GallaTor.Data.SqlServer
Imports GallaTor.Data
Imports GallaTor.Extensions
Imports GallaTor.UI.Core
Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.Elevage.Data
Imports GallaTor.FastSerializer
Imports Microsoft.Data.SqlClient

Namespace Elevage.Objets.References
	<Serializable> _
	Public NotInheritable Class CategorieEffectif
		Inherits EdeUpdatableDataEntity
		Implements ICopyable(Of CategorieEffectif)

		''' <summary>
		''' The setter stores a sex as the code "1", "2" or "0", and the Sexe property maps it back
		''' to the enum.
		''' </summary>
		Private _NomCourt As String
		Private _NomLong As String
		Private _LimiteAgeDebut As Integer
		Private _LimiteAgeFin As Integer
		Private _Sexe As String
		Private _TypeProduction As TypeProduction
		Private _EstVache As TypeAnimal
		''' <summary>
		''' Kept in step with _ModeExtraction: it holds that mode's IdModeExtraction, or an empty
		''' string once a mode setter has cleared the mode.
		''' </summary>
		Private _CdModeExtraction As String
		Private _ModeExtraction As ModeExtractionEffectif
		''' <summary>
		''' Shared cache for every instance; it stays Nothing until the Dictionary property is first
		''' read.
		''' </summary>
		Private Shared _DicRefCategorieEffectif As CategorieEffectifDictionary

#Region " Constructeur(s) "

		''' <summary>
		''' New categories default to the Lait production type and the Vache animal type.
		''' </summary>
		Public Sub New()
			_TypeProduction = Objets.Belterex.TypeProduction.Lait
			_EstVache = Objets.Belterex.TypeAnimal.Vache
		End Sub

		Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
			MyBase.New(dRow, rowPosition)
		End Sub

#If NetFx Then
		Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
		End Sub
#End If

#End Region

#If NetFx Then
		<Security.SecurityCritical()> _
		Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.GetObjectData(info, context)
		End Sub
#End If

#Region " Serialization "

		''' <summary>
		''' Each value must be written in the same order that InternalDeserializeOwnedData reads it
		''' back; reordering either list corrupts every field after the change. Enums are written as
		''' Int32 values.
		''' </summary>
		Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
			If (writer Is Nothing) Then Throw New ArgumentNullException("writer")
			MyBase.InternalSerializeOwnedData(writer, context)

			With writer
				.WriteOptimized(_NomCourt)
				.WriteOptimized(_NomLong)
				.WriteOptimized(_LimiteAgeDebut)
				.WriteOptimized(_LimiteAgeFin)
				.WriteOptimized(_Sexe)
				.WriteOptimized(CInt(_TypeProduction))
				.WriteOptimized(CInt(_EstVache))
				.WriteOptimized(_CdModeExtraction)
				' The mode object is written in full, separately from its code.
				.WriteObject(_ModeExtraction)
			End With
		End Sub

		Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)
			If (reader Is Nothing) Then Throw New ArgumentNullException("reader")
			MyBase.InternalDeserializeOwnedData(reader, context)

			With reader
				_NomCourt = .ReadOptimizedString()
				_NomLong = .ReadOptimizedString()
				_LimiteAgeDebut = .ReadOptimizedInt32()
				_LimiteAgeFin = .ReadOptimizedInt32()
				_Sexe = .ReadOptimizedString()
				_TypeProduction = CType(.ReadOptimizedInt32(), TypeProduction)
				_EstVache = CType(.ReadOptimizedInt32(), TypeAnimal)
				_CdModeExtraction = .ReadOptimizedString()
				_ModeExtraction = CType(.ReadObject(), ModeExtractionEffectif)
			End With
		End Sub

#End Region

#Region " Implémentation d'ICopyable(Of T) "

		''' <summary>
		''' Hides the base Copy so callers get a typed CategorieEffectif, cast from the object that
		''' CopyCore returns.
		''' </summary>
		Public Shadows Function Copy() As CategorieEffectif Implements ICopyable(Of CategorieEffectif).Copy
			Return CType(CopyCore, CategorieEffectif)
		End Function

#End Region

#Region " Data "

		''' <summary>
		''' Re-runs the id lookup for the current IdCategorie.
		''' </summary>
		Protected Overrides ReadOnly Property ReloadDataRow() As System.Data.DataRow
			Get
				Return ReadData(Me.IdCategorie)
			End Get
		End Property

		''' <summary>
		''' The "Race" column feeds TypeProduction. A null NomLong becomes an empty string, while
		''' the other columns are converted without a null check.
		''' </summary>
		Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
			If (dRow Is Nothing) Then Throw New ArgumentNullException("dRow")

			SetObjectDatabasePrimaryKeyValue(CInt(dRow.Item("IDCategorie")))

			_NomCourt = dRow.Item("NomCourt").ToString()
			_NomLong = (If(Not (dRow.IsNull("NomLong")), dRow.Item("NomLong").ToString(), String.Empty))
			_LimiteAgeDebut = CInt(dRow.Item("LimiteAgeDebut"))
			_LimiteAgeFin = CInt(dRow.Item("LimiteAgeFin"))
			_Sexe = dRow.Item("Sexe").ToString()
			_TypeProduction = CType(CInt(dRow.Item("Race")), TypeProduction)
			_EstVache = CType(CInt(dRow.Item("EstVache")), TypeAnimal)
			_ModeExtraction = ModeExtractionEffectif.Load(dRow.Item("CdModeExtraction").ToString())
			' The code is copied only when a mode is found for the row's value. Otherwise
			' _CdModeExtraction keeps its earlier value, which is Nothing for a fresh instance,
			' and validation then rejects it.
			If (_ModeExtraction IsNot Nothing) Then _CdModeExtraction = _ModeExtraction.IdModeExtraction
		End Sub

		Private Shared Function ReadData(ByVal id As Integer) As DataRow
			Return EdeDataWorker.NewInstance().GetDataRow(CommandType.StoredProcedure, "ref.sp_get_EFF_CATEGORIE_id", New SqlParameter() {New SqlParameter("@IDCategorie", id)})
		End Function

#End Region

#Region " Validation "

		''' <summary>
		''' Because the rules are chained with ElseIf, only the first failing rule shows a warning.
		''' For example, an instance with both an empty short label and a zero upper age limit
		''' reports only the label.
		''' </summary>
		Protected Overrides Sub OnValidating(ByVal e As GallaTor.Objets.Core.ValidatingEventArgs)
			If (e Is Nothing) Then Throw New ArgumentNullException("e")
			MyBase.OnValidating(e)

			If String.IsNullOrEmpty(_NomCourt) Then
				UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le libellé court de cette catégorie d'effectif est obligatoire !")
				e.Validated = False
			ElseIf _LimiteAgeFin = 0 Then
				UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "La limite d'âge supérieure de cette catégorie d'effectif est obligatoire !")
				e.Validated = False
			ElseIf _LimiteAgeDebut >= _LimiteAgeFin Then
				UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "La limite d'âge inférieure ne peut être supérieur à la limite d'âge supérieure de cette catégorie d'effectif est obligatoire !")
				e.Validated = False
			ElseIf String.IsNullOrEmpty(_Sexe) Then
				UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le sexe de cette catégorie d'effectif est obligatoire !")
				e.Validated = False
			ElseIf String.IsNullOrEmpty(_CdModeExtraction) Then
				UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le type de calcul d'effectif de cette catégorie d'effectif est obligatoire !")
				e.Validated = False
			End If
		End Sub

#End Region

#Region " Identité "

		Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
			Get
				Return Me.IdCategorie.ToNumberInvariantString()
			End Get
		End Property

		Public Overrides ReadOnly Property TypeEntiteMetier() As String
			Get
				Return "Catégorie de calcul d'effectif"
			End Get
		End Property

#End Region

#Region " Propriétés "

		''' <summary>
		''' The key is set in FillEntityFromDataRow from the IDCategorie column.
		''' </summary>
		Public ReadOnly Property IdCategorie() As Integer
			Get
				Return CInt(DatabasePrimaryKeyValue)
			End Get
		End Property

		Public Property NomCourt() As String
			Get
				Return _NomCourt
			End Get
			Set(ByVal value As String)
				If Not (String.Equals(_NomCourt, value)) Then
					OnPropertyChanging("NomCourt")

					_NomCourt = value

					OnPropertyChanged("NomCourt")
				End If
			End Set
		End Property

		Public Property NomLong() As String
			Get
				Return _NomLong
			End Get
			Set(ByVal value As String)
				If Not (String.Equals(_NomLong, value)) Then
					OnPropertyChanging("NomLong")

					_NomLong = value

					OnPropertyChanged("NomLong")
				End If
			End Set
		End Property

		Public Property LimiteAgeDebut() As Integer
			Get
				Return _LimiteAgeDebut
			End Get
			Set(ByVal value As Integer)
				If Not (Object.Equals(_LimiteAgeDebut, value)) Then
					OnPropertyChanging("LimiteAgeDebut")

					_LimiteAgeDebut = value

					OnPropertyChanged("LimiteAgeDebut")
				End If
			End Set
		End Property

		Public Property LimiteAgeFin() As Integer
			Get
				Return _LimiteAgeFin
			End Get
			Set(ByVal value As Integer)
				If Not (Object.Equals(_LimiteAgeFin, value)) Then
					OnPropertyChanging("LimiteAgeFin")

					_LimiteAgeFin = value

					OnPropertyChanged("LimiteAgeFin")
				End If
			End Set
		End Property

		''' <summary>
		''' Any stored code other than "1" or "2" reads back as Indefini, including "0", an empty
		''' string and Nothing.
		''' </summary>
		Public Property Sexe() As Sexe
			Get
				If (_Sexe = "1") Then
					Return Objets.Belterex.Sexe.Male
				ElseIf (_Sexe = "2") Then
					Return Objets.Belterex.Sexe.Femelle
				Else
					Return Objets.Belterex.Sexe.Indefini
				End If
			End Get
			Set(ByVal value As Sexe)
				Dim s As String
				Select Case value
					Case Objets.Belterex.Sexe.Male
						s = "1"
					Case Objets.Belterex.Sexe.Femelle
						s = "2"
					Case Objets.Belterex.Sexe.Indefini
						s = "0"
					' Enum values outside the three known members are stored as "0", the same as
					' Indefini.
					Case Else
						s = "0"
				End Select

				' The comparison uses the mapped code, so setting Indefini on an instance whose
				' code is already "0" raises no notification.
				If Not (Object.Equals(_Sexe, s)) Then
					OnPropertyChanging("Sexe")

					_Sexe = s

					OnPropertyChanged("Sexe")
				End If
			End Set
		End Property

		Public Property TypeProduction() As TypeProduction
			Get
				Return _TypeProduction
			End Get
			Set(ByVal value As TypeProduction)
				If Not (Object.Equals(_TypeProduction, value)) Then
					OnPropertyChanging("TypeProduction")

					_TypeProduction = value

					OnPropertyChanged("TypeProduction")
				End If
			End Set
		End Property

		Public Property TypeBovin() As TypeAnimal
			Get
				Return (_EstVache)
			End Get
			Set(ByVal value As TypeAnimal)
				If Not (Object.Equals(_EstVache, value)) Then
					OnPropertyChanging("TypeBovin")

					_EstVache = value

					OnPropertyChanged("TypeBovin")
				End If
			End Set
		End Property

		Public Property ModeExtraction() As ModeExtractionEffectif
			Get
				Return _ModeExtraction
			End Get
			Set(ByVal value As ModeExtractionEffectif)
				If Not (Object.Equals(_ModeExtraction, value)) Then
					' ModeExtractionLibelle and CodeModeExtraction both derive from this field, so
					' all three names are notified together.
					OnPropertyChanging("ModeExtraction", "CodeModeExtraction", "ModeExtractionLibelle")

					_ModeExtraction = value
					_CdModeExtraction = If(_ModeExtraction Is Nothing, String.Empty, _ModeExtraction.IdModeExtraction)

					OnPropertyChanged("ModeExtraction", "CodeModeExtraction", "ModeExtractionLibelle")
				End If
			End Set
		End Property

		Public Property CodeModeExtraction() As String
			Get
				Return _CdModeExtraction
			End Get
			Set(ByVal value As String)
				' The comparison uses the incoming code, but the stored code comes from the loaded
				' mode. For example, a code that loads no mode leaves ModeExtraction Nothing and
				' CodeModeExtraction empty, not the given value.
				If Not (String.Equals(_CdModeExtraction, value)) Then
					OnPropertyChanging("ModeExtraction", "CodeModeExtraction", "ModeExtractionLibelle")

					_ModeExtraction = ModeExtractionEffectif.Load(value)
					_CdModeExtraction = If(_ModeExtraction Is Nothing, String.Empty, _ModeExtraction.IdModeExtraction)

					OnPropertyChanged("ModeExtraction", "CodeModeExtraction", "ModeExtractionLibelle")
				End If
			End Set
		End Property

		Public ReadOnly Property ModeExtractionLibelle() As String
			Get
				Return If(_ModeExtraction IsNot Nothing, _ModeExtraction.LibelleModeExtraction, String.Empty)
			End Get
		End Property

#End Region

#Region " Dictionnaire "

		''' <summary>
		''' Loads the whole category collection on first access and reuses it afterwards, so later
		''' database changes are not seen until ResetDictionary clears the cache.
		''' </summary>
		Private Shared ReadOnly Property Dictionary() As CategorieEffectifDictionary
			Get
				If (_DicRefCategorieEffectif Is Nothing) Then
					_DicRefCategorieEffectif = CategorieEffectifDictionary.Load()
				End If
				Return _DicRefCategorieEffectif
			End Get
		End Property

		''' <summary>
		''' Returns Nothing for an unknown id instead of throwing.
		''' </summary>
		Public Shared Function GetCategorieEffectif(ByVal idCategorieEffectif As Integer) As CategorieEffectif
			If Not (Dictionary.ContainsKey(idCategorieEffectif)) Then Return Nothing
			Return Dictionary.Item(idCategorieEffectif)
		End Function

		Public Shared Function CategorieEffectifExists(ByVal idCategorieEffectif As Integer) As Boolean
			Return Dictionary.ContainsKey(idCategorieEffectif)
		End Function

		Private Shared Sub ResetDictionary()
			_DicRefCategorieEffectif = Nothing
		End Sub

		<Serializable> _
		Private NotInheritable Class CategorieEffectifDictionary
			Inherits System.Collections.Generic.Dictionary(Of Integer, CategorieEffectif)

			Private Sub New()
			End Sub

			''' <summary>
			''' Dictionary.Add throws ArgumentException if two categories share an IdCategorie.
			''' </summary>
			Public Sub New(ByVal queryResult As IEnumerable(Of CategorieEffectif))
				For Each e In queryResult
					MyBase.Add(e.IdCategorie, e)
				Next
			End Sub

			Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
				MyBase.New(info, context)
			End Sub

			<Security.SecurityCritical()> _
			Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
				MyBase.GetObjectData(info, context)
			End Sub

			Public Shared Function Load() As CategorieEffectifDictionary
				Return New CategorieEffectifDictionary(CategorieEffectifCollection.Load())
			End Function

		End Class

#End Region

	End Class
End Namespace
