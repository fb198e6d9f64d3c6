Imports System.Runtime.Serialization
Imports GallaTor.Data.SqlServer
Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports Lordaren.Elevage.Data
Imports Microsoft.Data.SqlClient

Namespace Elevage.Objets.ControlePerfViande

#Region "Classes"

	''' <summary>
	''' Raw carcass fields shared by rows read from the database and rows imported from files. Every
	''' change goes through the property setters, which raise change notifications.
	''' </summary>
	<Serializable()>
	Public MustInherit Class BaseDonneesBrutesCopvial
		Inherits EdeUpdatableDataEntityAvecHistoMaj

#Region "Constructeurs"

		''' <summary>Constructeur par défaut protégé.</summary>
		''' <remarks>Le constructeur par défaut est fourni automatiquement par le compilateur, mais uniquement s'il n'y a pas d'autres constructeurs.</remarks>
		Protected Sub New()
			MyBase.New()
		End Sub

		''' <summary>Constructeur permettant de charger l'objet à l'aide des données provenant d'une source de données tabulaires.</summary>
		''' <param name="dRow">Row contenant les données à partir desquelles on veut créer l'objet.</param>
		''' <exception cref="System.ArgumentNullException">Si dRow est Nothing (null en C#).</exception>
		Protected Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
			MyBase.New(dRow, rowPosition)
		End Sub

		Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
			MyBase.New(info, context)
		End Sub

		<System.Security.SecurityCritical()>
		Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
			MyBase.GetObjectData(info, context)
		End Sub

#End Region

#Region "Implémentation des méthodes abstraites de la classe de base pour la sérialisation"

		Protected Overrides Sub InternalSerializeOwnedData(writer As GallaTor.FastSerializer.SerializationWriter, context As Object)
			If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))

			' The write order below must match the read order in InternalDeserializeOwnedData
			' field for field. Adding, removing or moving a field means changing both at the same
			' position; otherwise data written with the old layout is read into the wrong members.
			MyBase.InternalSerializeOwnedData(writer, context)

			writer.WriteOptimized(_CpBovin)
			writer.WriteOptimized(_NumBovin)
			writer.WriteOptimized(_DtEnlevement)
			writer.WriteOptimized(_DtAbattage)
			writer.WriteOptimized(_CdSecteurProduit)
			writer.WriteOptimized(_CdProduit)
			writer.WriteOptimized(_Race)
			writer.WriteOptimized(_Classement)
			writer.WriteOptimized(_Engraissement)
			writer.WriteOptimized(_Poids)
			writer.WriteOptimized(_Montant)
			writer.WriteOptimized(_CpCheptel)
			writer.WriteOptimized(_NumCheptel)
		End Sub

		Protected Overrides Sub InternalDeserializeOwnedData(reader As GallaTor.FastSerializer.SerializationReader, context As Object)
			If reader Is Nothing Then Throw New ArgumentNullException(NameOf(reader))

			MyBase.InternalDeserializeOwnedData(reader, context)

			' Reads must follow the write order above exactly: thirteen values, in this sequence:
			' strings, two dates, strings, two decimals, then the two herd strings.
			With reader
				_CpBovin = .ReadOptimizedString()
				_NumBovin = .ReadOptimizedString()
				_DtEnlevement = .ReadOptimizedDateTime()
				_DtAbattage = .ReadOptimizedDateTime()
				_CdSecteurProduit = .ReadOptimizedString()
				_CdProduit = .ReadOptimizedString()
				_Race = .ReadOptimizedString()
				_Classement = .ReadOptimizedString()
				_Engraissement = .ReadOptimizedString()
				_Poids = .ReadOptimizedDecimal()
				_Montant = .ReadOptimizedDecimal()
				_CpCheptel = .ReadOptimizedString()
				_NumCheptel = .ReadOptimizedString()
			End With
		End Sub

#End Region

#Region "Propriétés"

		Private _CpBovin As String
		Public Property PaysBovin As String
			Get
				Return _CpBovin
			End Get
			Set(value As String)
				' Every setter follows this pattern. Object.Equals compares the values, so
				' notifications fire only on a real change, with Changing before the assignment
				' and Changed after it.
				If Not Object.Equals(_CpBovin, value) Then
					OnPropertyChanging(NameOf(PaysBovin))
					_CpBovin = value
					OnPropertyChanged(NameOf(PaysBovin))
				End If
			End Set
		End Property

		Private _NumBovin As String
		Public Property NumeroBovin As String
			Get
				Return _NumBovin
			End Get
			Set(value As String)
				If Not Object.Equals(_NumBovin, value) Then
					OnPropertyChanging(NameOf(NumeroBovin))
					_NumBovin = value
					OnPropertyChanged(NameOf(NumeroBovin))
				End If
			End Set
		End Property

		Private _DtEnlevement As Date
		Public Property DateEnlevement As Date
			Get
				Return _DtEnlevement
			End Get
			Set(value As Date)
				If Not Object.Equals(_DtEnlevement, value) Then
					OnPropertyChanging(NameOf(DateEnlevement))
					_DtEnlevement = value
					OnPropertyChanged(NameOf(DateEnlevement))
				End If
			End Set
		End Property

		Private _DtAbattage As Date
		Public Property DateAbattage As Date
			Get
				Return _DtAbattage
			End Get
			Set(value As Date)
				If Not Object.Equals(_DtAbattage, value) Then
					OnPropertyChanging(NameOf(DateAbattage))
					_DtAbattage = value
					OnPropertyChanged(NameOf(DateAbattage))
				End If
			End Set
		End Property

		Private _CdSecteurProduit As String
		Public Property CodeSecteurProduit As String
			Get
				Return _CdSecteurProduit
			End Get
			Set(value As String)
				If Not Object.Equals(_CdSecteurProduit, value) Then
					OnPropertyChanging(NameOf(CodeSecteurProduit))
					_CdSecteurProduit = value
					OnPropertyChanged(NameOf(CodeSecteurProduit))
				End If
			End Set
		End Property

		Private _CdProduit As String
		Public Property CodeProduit As String
			Get
				Return _CdProduit
			End Get
			Set(value As String)
				If Not Object.Equals(_CdProduit, value) Then
					OnPropertyChanging(NameOf(CodeProduit))
					_CdProduit = value
					OnPropertyChanged(NameOf(CodeProduit))
				End If
			End Set
		End Property

		Private _Race As String
		Public Property Race As String
			Get
				Return _Race
			End Get
			Set(value As String)
				If Not Object.Equals(_Race, value) Then
					OnPropertyChanging(NameOf(Race))
					_Race = value
					OnPropertyChanged(NameOf(Race))
				End If
			End Set
		End Property

		Private _Classement As String
		Public Property Classement As String
			Get
				Return _Classement
			End Get
			Set(value As String)
				If Not Object.Equals(_Classement, value) Then
					OnPropertyChanging(NameOf(Classement))
					_Classement = value
					OnPropertyChanged(NameOf(Classement))
				End If
			End Set
		End Property

		Private _Engraissement As String
		Public Property Engraissement As String
			Get
				Return _Engraissement
			End Get
			Set(value As String)
				If Not Object.Equals(_Engraissement, value) Then
					OnPropertyChanging(NameOf(Engraissement))
					_Engraissement = value
					OnPropertyChanged(NameOf(Engraissement))
				End If
			End Set
		End Property

		Private _Poids As Decimal
		Public Property Poids As Decimal
			Get
				Return _Poids
			End Get
			Set(value As Decimal)
				If Not Object.Equals(_Poids, value) Then
					OnPropertyChanging(NameOf(Poids))
					_Poids = value
					OnPropertyChanged(NameOf(Poids))
				End If
			End Set
		End Property

		Private _Montant As Decimal
		Public Property Montant As Decimal
			Get
				Return _Montant
			End Get
			Set(value As Decimal)
				If Not Object.Equals(_Montant, value) Then
					OnPropertyChanging(NameOf(Montant))
					_Montant = value
					OnPropertyChanged(NameOf(Montant))
				End If
			End Set
		End Property

		Private _CpCheptel As String
		Public Property PaysCheptel As String
			Get
				Return _CpCheptel
			End Get
			Set(value As String)
				If Not Object.Equals(_CpCheptel, value) Then
					OnPropertyChanging(NameOf(PaysCheptel))
					_CpCheptel = value
					OnPropertyChanged(NameOf(PaysCheptel))
				End If
			End Set
		End Property

		Private _NumCheptel As String
		Public Property NumeroCheptel As String
			Get
				Return _NumCheptel
			End Get
			Set(value As String)
				If Not Object.Equals(_NumCheptel, value) Then
					OnPropertyChanging(NameOf(NumeroCheptel))
					_NumCheptel = value
					OnPropertyChanged(NameOf(NumeroCheptel))
				End If
			End Set
		End Property

#End Region

	End Class

	''' <summary>
	''' Raw data row stored in the database and reloaded by its Id.
	''' </summary>
	<Serializable()>
	Public NotInheritable Class DonneesBrutesCopvial
		Inherits BaseDonneesBrutesCopvial
		Implements ICopyable(Of DonneesBrutesCopvial)

#Region "Constructeurs"

		''' <summary>Constructeur par défaut.</summary>
		''' <remarks>Le constructeur par défaut est fourni automatiquement par le compilateur, mais uniquement s'il n'y a pas d'autres constructeurs.</remarks>
		Public Sub New()
			MyBase.New()
		End Sub

		''' <summary>Constructeur permettant de charger l'objet à l'aide des données provenant d'une source de données tabulaires.</summary>
		''' <param name="dRow">Row contenant les données à partir desquelles on veut créer l'objet.</param>
		''' <exception cref="System.ArgumentNullException">Si dRow est Nothing (null en C#).</exception>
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

#Region "ICopyable"
		Public Shadows Function Copy() As DonneesBrutesCopvial Implements ICopyable(Of DonneesBrutesCopvial).Copy
			Return DirectCast(MyBase.CopyCore(), DonneesBrutesCopvial)
		End Function
#End Region

#Region "Implémentation des membres de la classe de base"

		'     Déclaration de la fonction devant ramener la dRow de toutes les données pour l'entité dont on a besoin lorsque l'on
		'     désire recharger entièrement l'entité.
		'     
		'     Retours : DataRow.  Cette dRow doit contenir toutes les données pour l'entité.
		'     
		'     Remarque : Cette fonction doit retourner toutes les données pour l'entité.  En d'autres mots, s'il y a
		' plusieurs
		'     sources de données liées, il faut s'assurer que tous les membres de l'entité soient remplis.
		'     
		Protected Overrides ReadOnly Property ReloadDataRow As DataRow
			Get
				Return ReadData(IdDonneesBrutes)
			End Get
		End Property

		'     Déclaration de la méthode à utiliser pour remplir l'entité à partir du DataRow recueilli par un appel à
		'     ReadData.
		'     
		'     Remarque : Les membres sont directement affectés par rapport aux propriétés et valeurs de la dRow et
		'     conséquemment, cette méthode ne devrait jamais générer d'événements ou autre appels pouvant causer de la récusivité. Le but étant que cette méthode ne soit qu'un simple assignement des membres de la classe.
		'     
		Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
			If dRow Is Nothing Then Throw New ArgumentNullException(NameOf(dRow))

			' Lock la date de mise à jour du state afin d'empêcher qu'elle soit modifiée lors des appels
			Dim lockStateValue As Guid = LockDateStateValue()

			' The setters used below raise change notifications. The lock taken just above keeps
			' them from moving the state date, so UnlockDataStateValue must come after the last
			' assignment.
			MyBase.FillEntityFromDataRow(dRow, rowPosition)

			' Id, DtEnlevement and Poids must be non-null, because CInt, CDate and CDec throw on
			' DBNull. Text columns read with ToString turn DBNull into an empty string.
			SetObjectDatabasePrimaryKeyValue(CInt(dRow("Id")))
			PaysBovin = dRow("CpBovin").ToString()
			NumeroBovin = dRow("NumBovin").ToString()
			DateEnlevement = CDate(dRow("DtEnlevement"))
			' If yields a Date here, so a null DtAbattage becomes Date's default value rather than
			' a null.
			DateAbattage = If(Not dRow.IsNull("DtAbattage"), CDate(dRow("DtAbattage")), Nothing)
			CodeSecteurProduit = dRow("CdSecteurProduit").ToString()
			CodeProduit = dRow("CdProduit").ToString()
			Race = dRow("Race").ToString()
			Classement = dRow("Classement").ToString()
			Engraissement = dRow("Engraissement").ToString()
			Poids = CDec(dRow("Poids"))
			Montant = If(Not dRow.IsNull("Montant"), CDec(dRow("Montant")), 0D)
			' A null herd country or herd number becomes an empty string.
			PaysCheptel = If(Not dRow.IsNull("CpCheptel"), dRow("CpCheptel").ToString(), String.Empty)
			NumeroCheptel = If(Not dRow.IsNull("NumCheptel"), dRow("NumCheptel").ToString(), String.Empty)

			' Remet la date de mise à jour du state à sa valeur initiale
			UnlockDataStateValue(lockStateValue)
		End Sub

		Public Overrides ReadOnly Property IdentiteEntiteMetier As String
			Get
				Return IdDonneesBrutes.ToNumberInvariantString()
			End Get
		End Property

		Public Overrides ReadOnly Property TypeEntiteMetier As String
			Get
				Return "Données Brutes COPVIAL"
			End Get
		End Property

#End Region

#Region "Propriétés"

		''' <summary>
		''' Same value as the database key set in FillEntityFromDataRow.
		''' </summary>
		Public ReadOnly Property IdDonneesBrutes As Integer
			Get
				Return CInt(DatabasePrimaryKeyValue)
			End Get
		End Property

#End Region

#Region "Opérations BD"

#Region "Lecture"

		Private Shared Function ReadData(ByVal id As Integer) As DataRow
			Dim worker As EdeDataWorker = EdeDataWorker.NewInstance()

			Dim sqlText As String = "ede.sp_get_COPVIAL_DONNEES_BRUTES_id"

			Return worker.GetDataRow(
				CommandType.StoredProcedure,
				sqlText,
				{New SqlParameter("@Id", id)}
			)
		End Function

		''' <summary>Méthode permettant de charger les données et de créer l'entité.</summary>
		''' <param name="id">Id de données brutes à utiliser lors du chargement initial.</param>
		''' <returns>Instance d'objet chargé ou null (Nothing) si aucune donnée n'est trouvée.</returns>
		Public Shared Function Load(ByVal id As Integer) As DonneesBrutesCopvial
			' Nothing when the stored procedure returns no row, so callers must check the result.
			Dim dRow As DataRow = ReadData(id)

			If dRow IsNot Nothing Then
				Return New DonneesBrutesCopvial(dRow, 1)
			End If

			Return Nothing
		End Function

#End Region

#End Region

	End Class

	''' <summary>
	''' Holds database rows only. It has no Load, so instances come from NewInstance with an
	''' existing query result.
	''' </summary>
	<Serializable()>
	Public NotInheritable Class DonneesBrutesCopvialCollection
		Inherits BaseEdeUpdatableDataEntityAvecHistoMajCollection(Of DonneesBrutesCopvial)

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

		Public Shared Shadows Function NewInstance() As DonneesBrutesCopvialCollection
			Return New DonneesBrutesCopvialCollection()
		End Function

		Public Shared Shadows Function NewInstance(ByVal queryResult As IEnumerable(Of DonneesBrutesCopvial)) As DonneesBrutesCopvialCollection
			Dim objReturn As DonneesBrutesCopvialCollection = NewInstance()
			objReturn.InitializeCollection(queryResult)

			Return objReturn
		End Function

#End Region

	End Class

	''' <summary>
	''' Row of an imported file. It cannot be reloaded or saved, because both overrides throw, so
	''' the data lives only in memory.
	''' </summary>
	<Serializable()>
	Public NotInheritable Class ImportDonneesBrutesCopvial
		Inherits BaseDonneesBrutesCopvial
		Implements ICopyable(Of ImportDonneesBrutesCopvial)

#Region "Constructeurs"

		''' <summary>Constructeur par défaut.</summary>
		''' <remarks>Le constructeur par défaut est fourni automatiquement par le compilateur, mais uniquement s'il n'y a pas d'autres constructeurs.</remarks>
		Public Sub New()
			MyBase.New()
		End Sub

		''' <summary>Constructeur permettant de charger l'objet à l'aide des données provenant d'une source de données tabulaires.</summary>
		''' <param name="dRow">Row contenant les données à partir desquelles on veut créer l'objet.</param>
		''' <exception cref="System.ArgumentNullException">Si dRow est Nothing (null en C#).</exception>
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

#Region "ICopyable"
		Public Shadows Function Copy() As ImportDonneesBrutesCopvial Implements ICopyable(Of ImportDonneesBrutesCopvial).Copy
			Return DirectCast(MyBase.CopyCore(), ImportDonneesBrutesCopvial)
		End Function
#End Region

#Region "Implémentation des membres de la classe de base"

		'     Déclaration de la fonction devant ramener la dRow de toutes les données pour l'entité dont on a besoin lorsque l'on
		'     désire recharger entièrement l'entité.
		'     
		'     Retours : DataRow.  Cette dRow doit contenir toutes les données pour l'entité.
		'     
		'     Remarque : Cette fonction doit retourner toutes les données pour l'entité.  En d'autres mots, s'il y a
		' plusieurs
		'     sources de données liées, il faut s'assurer que tous les membres de l'entité soient remplis.
		'     
		Protected Overrides ReadOnly Property ReloadDataRow As DataRow
			Get
				ThrowNoReloadSupportException()

				' Never reached, since the call above throws; the Return only satisfies the
				' property's return type.
				Return Nothing
			End Get
		End Property

		Protected Overrides Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean
			ThrowNoSaveToDatabaseSupportException()

			' Never reached after the throw above.
			Return False
		End Function

		'     Déclaration de la méthode à utiliser pour remplir l'entité à partir du DataRow recueilli par un appel à
		'     ReadData.
		'     
		'     Remarque : Les membres sont directement affectés par rapport aux propriétés et valeurs de la dRow et
		'     conséquemment, cette méthode ne devrait jamais générer d'événements ou autre appels pouvant causer de la récusivité. Le but étant que cette méthode ne soit qu'un simple assignement des membres de la classe.
		'     
		Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
			If dRow Is Nothing Then Throw New ArgumentNullException(NameOf(dRow))

			' Lock la date de mise à jour du state afin d'empêcher qu'elle soit modifiée lors des appels
			Dim lockStateValue As Guid = LockDateStateValue()

			' Column names follow the imported file. DataRow.IsNull throws for a column the table
			' lacks, so every column named here must exist, even if it is empty. A null cell
			' leaves the field at its default: Nothing, zero or the Date default.
			If (Not dRow.IsNull("PAYS")) Then
				MyBase.PaysBovin = dRow("PAYS").ToString()
			End If
			If (Not dRow.IsNull("ANIMAL")) Then
				MyBase.NumeroBovin = dRow("ANIMAL").ToString()
			End If
			If (Not dRow.IsNull("ENLEVEMENT")) Then
				' Unlike ABATTAGE, ENLEVEMENT goes through CDate, so a non-null value that cannot
				' be parsed throws instead of being skipped.
				MyBase.DateEnlevement = CDate(dRow("ENLEVEMENT"))
			End If
			Dim dtAbattage As Date
			' A slaughter date is kept only when it parses and is later than the cut-off literal
			' on this line. Otherwise DateAbattage stays at the Date default.
			If (Not dRow.IsNull("ABATTAGE")) AndAlso (Date.TryParse(dRow("ABATTAGE").ToString(), dtAbattage)) AndAlso (Date.Compare(dtAbattage, CDate("31/12/1999")) > 0) Then
				MyBase.DateAbattage = dtAbattage
			End If
			If (Not dRow.IsNull("SECT-PRODUCT-ACHAT")) Then
				MyBase.CodeSecteurProduit = dRow("SECT-PRODUCT-ACHAT").ToString()
			End If
			If (Not dRow.IsNull("CODE-PRODUIT-ACHAT")) Then
				MyBase.CodeProduit = dRow("CODE-PRODUIT-ACHAT").ToString()
			End If
			If (Not dRow.IsNull("RACE")) Then
				MyBase.Race = dRow("RACE").ToString()
			End If
			If (Not dRow.IsNull("CLT")) Then
				MyBase.Classement = dRow("CLT").ToString()
			End If
			If (Not dRow.IsNull("ENG")) Then
				MyBase.Engraissement = dRow("ENG").ToString()
			End If
			If (Not dRow.IsNull("POIDS")) Then
				' CDec throws on non-numeric text, so a bad weight or amount stops the whole row.
				MyBase.Poids = CDec(dRow("POIDS"))
			End If
			If (Not dRow.IsNull("MONTANT")) Then
				MyBase.Montant = CDec(dRow("MONTANT"))
			End If
			' The file carries no herd country, so "FR" is set together with the number. A null
			' cell leaves both herd fields at Nothing.
			If (Not dRow.IsNull("CHEPTEL-EDE")) Then
				MyBase.PaysCheptel = "FR"
				MyBase.NumeroCheptel = dRow("CHEPTEL-EDE").ToString()
			End If

			' Remet la date de mise à jour du state à sa valeur initiale
			UnlockDataStateValue(lockStateValue)
		End Sub

		Public Overrides ReadOnly Property IdentiteEntiteMetier As String
			Get
				' For example, country "FR" and number "0123456789" give "FR 0123456789"; when
				' both parts are missing only the space remains.
				Return PaysBovin & " " & NumeroBovin
			End Get
		End Property

		Public Overrides ReadOnly Property TypeEntiteMetier As String
			Get
				Return "Données Brutes COPVIAL pour import"
			End Get
		End Property

		''' <summary>
		''' These Shadows read-only properties hide the setters only from callers typed as
		''' ImportDonneesBrutesCopvial. Through a BaseDonneesBrutesCopvial reference the setters
		''' remain usable.
		''' </summary>
		Public Shadows ReadOnly Property PaysBovin As String
			Get
				Return MyBase.PaysBovin
			End Get
		End Property

		Public Shadows ReadOnly Property NumeroBovin As String
			Get
				Return MyBase.NumeroBovin
			End Get
		End Property

		Public Shadows ReadOnly Property DateEnlevement As Date
			Get
				Return MyBase.DateEnlevement
			End Get
		End Property

		Public Shadows ReadOnly Property DateAbattage As Date
			Get
				Return MyBase.DateAbattage
			End Get
		End Property

		Public Shadows ReadOnly Property CodeSecteurProduit As String
			Get
				Return MyBase.CodeSecteurProduit
			End Get
		End Property

		Public Shadows ReadOnly Property CodeProduit As String
			Get
				Return MyBase.CodeProduit
			End Get
		End Property

		Public Shadows ReadOnly Property Race As String
			Get
				Return MyBase.Race
			End Get
		End Property

		Public Shadows ReadOnly Property Classement As String
			Get
				Return MyBase.Classement
			End Get
		End Property

		Public Shadows ReadOnly Property Engraissement As String
			Get
				Return MyBase.Engraissement
			End Get
		End Property

		Public Shadows ReadOnly Property Poids As Decimal
			Get
				Return MyBase.Poids
			End Get
		End Property

		Public Shadows ReadOnly Property Montant As Decimal
			Get
				Return MyBase.Montant
			End Get
		End Property

		Public Shadows ReadOnly Property PaysCheptel As String
			Get
				Return MyBase.PaysCheptel
			End Get
		End Property

		Public Shadows ReadOnly Property NumeroCheptel As String
			Get
				Return MyBase.NumeroCheptel
			End Get
		End Property

#End Region

	End Class

#End Region

End Namespace
