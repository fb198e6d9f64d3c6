Imports GallaTor
Imports GallaTor.Data
Imports GallaTor.Extensions
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Core.SqlServer
Imports GallaTor.Objets.Core.FieldConstraint
Imports GallaTor.Comparers
Imports GallaTor.UI.Core
Imports Lordaren.InterServices.Data
Imports Microsoft.Data.SqlClient
Imports System.Data.SqlDbType

Namespace Objets
	''' <summary>
	''' Objet métier représentant une diminution dans une facture
	''' </summary>
	<Serializable()>
	Public NotInheritable Class Diminution
		Inherits SqlServerUpdatableDataEntity
		Implements ICopyable(Of Diminution)

#Region "Constructeurs / Destructeurs / Initialize"

		''' <summary>
		''' Constructeur par défaut
		''' </summary>
		Public Sub New()
			'Instanciation de type valeur avec référence
			Me._Montant = New Montant

		End Sub

		''' <summary>
		''' Constructeur depuis les données d'un datarow spécifique
		''' </summary>
		''' <param name="dRow">Ligne de données contenant les colonnes d'information de la diminution</param>
		''' <exception cref="ArgumentNullException">Le paramètre <paramref name="dRow"/> est null</exception>
		Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)

			' Private: Load is the only path that builds a reduction from a database row, always
			' with row position 1.
			MyBase.New(dRow, rowPosition)

		End Sub

		''' <summary>
		''' Constructeur spécifique de désérialisation
		''' </summary>
		Private Sub New(ByVal info As Runtime.Serialization.SerializationInfo, _
						ByVal context As Runtime.Serialization.StreamingContext)

			MyBase.New(info, context)

		End Sub

		''' <summary>
		''' Désérialisation
		''' </summary>
		''' <param name="info">Conteneur des données od sérialisation</param>
		''' <param name="context">Source et destination de l'objet sérialisé</param>
		<Security.SecurityCritical()>
		Public Overrides Sub GetObjectData(info As Runtime.Serialization.SerializationInfo, context As Runtime.Serialization.StreamingContext)

			MyBase.GetObjectData(info, context)

		End Sub

		''' <summary>
		''' Sérialisation des propriétés de l'entité du ou des niveaux supérieurs de l'entité
		''' </summary>
		Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, _
														   ByVal context As Object)
			If (writer Is Nothing) Then Throw New ArgumentNullException("writer")

			' The base data is written first; InternalDeserializeOwnedData reads the base first in
			' the same way.
			MyBase.InternalSerializeOwnedData(writer, context)

			With writer
				' The write order here must match the read order exactly: invoice code, amount,
				' UBE count, species, comment, loaded flag, invoice. A field added on one side
				' only shifts every later read.
				.WriteOptimized(Me._CdFacture)
				.WriteObject(Me._Montant)
				.WriteOptimized(Me._NbUbe)
				.WriteOptimized(Me._EspeceCVO)
				.WriteOptimized(Me._Commentaire)

				'Relation préchargée
				.Write(Me._Loaded_Facture)
				' The preloaded invoice travels with its flag, so the receiving side does not
				' query the database again.
				.WriteObject(Me._Facture)
			End With

		End Sub

		''' <summary>
		''' Désérialisation des propriétés de l'entité du ou des niveaux supérieurs de l'entité
		''' </summary>
		Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, _
															 ByVal context As Object)
			If (reader Is Nothing) Then Throw New ArgumentNullException("reader")

			MyBase.InternalDeserializeOwnedData(reader, context)

			With reader
				' Same order as the writes in InternalSerializeOwnedData; any change must be made
				' on both sides.
				Me._CdFacture = .ReadOptimizedInt32()
				Me._Montant = DirectCast(.ReadObject(), Montant)
				Me._NbUbe = .ReadOptimizedDecimal()
				Me._EspeceCVO = .ReadOptimizedString()
				Me._Commentaire = .ReadOptimizedString()

				'Relation préchargée
				Me._Loaded_Facture = .ReadBoolean()
				Me._Facture = DirectCast(.ReadObject(), Facture)
			End With

		End Sub

		''' <summary>
		'''  Méthode de clônage
		''' </summary>
		Public Function Copy() As Diminution Implements ICopyable(Of Diminution).Copy

			Return DirectCast(Me.CopyCore(), Diminution)

		End Function

#End Region

#Region "Méthodes d'accés aux données"

		''' <summary>
		''' Lecture synchronisée des données de l'entité depuis la base de données
		''' </summary>
		Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
			Get
				Return ReadData(Me.IdDiminution)
			End Get
		End Property

		''' <summary>
		''' Indique l'instance du worker de données utilisée
		''' </summary>
		Protected Overrides ReadOnly Property UpdateDataWorker() As DBWorker
			Get
				Return InterServicesDataWorker.NewInstance()
			End Get
		End Property

		''' <summary>
		''' Remplissage des propriétés de l'entités depuis une ligne de données
		''' </summary>
		Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)

			If (dRow Is Nothing) Then Throw New ArgumentNullException("dRow")

			' A fresh Montant is built rather than refilling the old one, because Total hands out
			' the reference and callers holding it would otherwise see their values change on
			' reload.
			Me._Montant = New Montant

			' IdDiminution, CdFacture, the three amounts and NbUbe must be non-null in the row;
			' CInt and CDec throw on DBNull.
			Me.SetObjectDatabasePrimaryKeyValue(CInt(dRow("IdDiminution")))
			Me._CdFacture = CInt(dRow("CdFacture"))
			Me._Montant.HT = CDec(dRow("MontantHT"))
			Me._Montant.Tva = CDec(dRow("MontantTVA"))
			Me._Montant.Ttc = CDec(dRow("MontantTTC"))
			Me._NbUbe = CDec(dRow("NbUbe"))
			' A null species or comment becomes an empty string, so these properties are never
			' Nothing after a load.
			Me._EspeceCVO = If(dRow.IsNull("EspeceCVO"), String.Empty, dRow("EspeceCVO").ToString())
			Me._Commentaire = If(dRow.IsNull("Commentaire"), String.Empty, dRow("Commentaire").ToString())

			' Clearing the flag makes the next Facture access query again, since the invoice code
			' may have changed on reload.
			Me._Loaded_Facture = False
		End Sub

		''' <summary>
		''' Mise à jour de la diminution par dbo.Action_FAC_DIMINUTION
		''' </summary>
		Protected Overrides Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean
			Dim pIdDiminution As New SqlParameter("@IdDiminution", SqlDbType.Int) With {.Direction = ParameterDirection.InputOutput, .Value = If(mode = ModeInsert, DBNull.Value, FillParameter(Me.IdDiminution))}
			Dim success As Boolean = ProcessEntityWithUpdateResults(ExecuteNonQuery(CommandType.StoredProcedure, "dbo.Action_FAC_DIMINUTION",
				New SqlParameter("@MODE", SqlDbType.Char, 1) With {.Value = FillParameter(mode)},
				pIdDiminution,
				New SqlParameter("@CdFacture", SqlDbType.Int) With {.Value = FillParameter(Me._CdFacture)},
				New SqlParameter("@MontantHT", SqlDbType.Decimal) With {.Precision = 8, .Scale = 2, .Value = FillParameter(Me._Montant.HT)},
				New SqlParameter("@MontantTVA", SqlDbType.Decimal) With {.Precision = 8, .Scale = 2, .Value = FillParameter(Me._Montant.Tva)},
				New SqlParameter("@MontantTTC", SqlDbType.Decimal) With {.Precision = 8, .Scale = 2, .Value = FillParameter(Me._Montant.Ttc)},
				New SqlParameter("@NbUbe", SqlDbType.Decimal) With {.Precision = 8, .Scale = 2, .Value = FillParameter(Me._NbUbe)},
				New SqlParameter("@EspeceCVO", SqlDbType.VarChar, 2) With {.Value = FillParameter(Me._EspeceCVO)},
				New SqlParameter("@Commentaire", SqlDbType.VarChar, 250) With {.Value = FillParameter(Me._Commentaire)}))
			' Sur une insertion, la procédure rend la clé créée.
			If success AndAlso mode = ModeInsert AndAlso TypeOf pIdDiminution.Value Is Integer Then Me.SetObjectDatabasePrimaryKeyValue(pIdDiminution.Value)
			Return success
		End Function

		''' <summary>
		''' Interception de la validation des données
		''' </summary>
		Protected Overrides Sub OnValidating(ByVal e As ValidatingEventArgs)

			If (e Is Nothing) Then Throw New ArgumentNullException("e")

			MyBase.OnValidating(e)

			' The checks stop at the first failure, so only one warning is shown per validation.
			' Tax may be zero; HT and TTC may not, though negatives pass.
			If (Me._CdFacture = 0) Then
				UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le code de la facture rattachée est obligatoire !")
				e.Validated = False
			ElseIf (Me._Montant.HT = 0) Then
				UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le montant HT doit être différent de zéro !")
				e.Validated = False
			ElseIf (Me._Montant.Ttc = 0) Then
				UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le montant TTC doit être différent de zéro !")
				e.Validated = False
			End If

		End Sub

#End Region

#Region "Propriétés"

		''' <summary>
		''' Libellé de l'entité
		''' </summary>
		Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
			Get
				Return Me.IdDiminution.ToNumberInvariantString()
			End Get
		End Property

		''' <summary>
		''' Propriété de libellé de l'entité de données
		''' </summary>
		Public Overrides ReadOnly Property TypeEntiteMetier() As String
			Get
				Return "Diminution"
			End Get
		End Property

		''' <summary>
		''' Identifiant (clé primaire) de la table de diminution
		''' </summary>
		Public ReadOnly Property IdDiminution() As Integer
			Get
				Return CInt(Me.DatabasePrimaryKeyValue)
			End Get
		End Property

		''' <summary>
		''' Code de la facture à laquelle cette diminution est rattachée
		''' </summary>
		Public Property CodeFacture() As Integer
			Get
				Return Me._CdFacture
			End Get
			Set(ByVal value As Integer)
				' Changing the invoice code discards the cached invoice so that Facture reloads
				' the one matching the new code.
				If Not Object.Equals(Me._CdFacture, value) Then
					OnPropertyChanging("CodeFacture")
					Me._CdFacture = value
					Me.InvalidateLoadedFacture()
					OnPropertyChanged("CodeFacture")
				End If
			End Set
		End Property
		Private _CdFacture As Integer

		''' <summary>
		''' Montant de la diminution
		''' </summary>
		Public Property Total() As Montant
			Get
				Return Me._Montant
			End Get
			Set(ByVal value As Montant)
				If Not Object.Equals(Me._Montant, value) Then
					' The three label properties derive from Total, so their change notifications
					' are raised with it. Changing HT, Tva or Ttc directly on the returned object
					' raises none of them.
					OnPropertyChanging("Total", "LibelleTotalHT", "LibelleTotalTva", "LibelleTotalTtc")
					Me._Montant = value
					OnPropertyChanged("Total", "LibelleTotalHT", "LibelleTotalTva", "LibelleTotalTtc")
				End If
			End Set
		End Property
		Private _Montant As Montant

		''' <summary>
		''' Montant hors taxe
		''' </summary>
		Public ReadOnly Property LibelleTotalHT() As String
			Get
				' Total must not be Nothing; these labels and validation dereference it without a
				' check.
				Return Me._Montant.HT.ToCurrencyString()
			End Get
		End Property

		''' <summary>
		''' Taxe
		''' </summary>
		Public ReadOnly Property LibelleTotalTva() As String
			Get
				Return Me._Montant.Tva.ToCurrencyString()
			End Get
		End Property

		''' <summary>
		''' Montant toutes taxes comprises
		''' </summary>
		Public ReadOnly Property LibelleTotalTtc() As String
			Get
				Return Me._Montant.Ttc.ToCurrencyString()
			End Get
		End Property

		''' <summary>
		''' Nombre d'UBE si diminution à cause de cvo
		''' </summary>
		Public Property NombreUbe() As Decimal
			Get
				Return Me._NbUbe
			End Get
			Set(ByVal value As Decimal)
				If Not Object.Equals(Me._NbUbe, value) Then
					OnPropertyChanging("NombreUbe")
					Me._NbUbe = value
					OnPropertyChanged("NombreUbe")
				End If
			End Set
		End Property
		Private _NbUbe As Decimal

		''' <summary>
		''' Espèce si diminution à cause de cvo
		''' </summary>
		Public Property EspeceCvo() As String
			Get
				Return Me._EspeceCVO
			End Get
			Set(ByVal value As String)
				If Not Object.Equals(Me._EspeceCVO, value) Then
					OnPropertyChanging("EspeceCvo")
					Me._EspeceCVO = value
					OnPropertyChanged("EspeceCvo")
				End If
			End Set
		End Property
		Private _EspeceCVO As String

		''' <summary>
		''' Commentaire
		''' </summary>
		Public Property Commentaire() As String
			Get
				Return Me._Commentaire
			End Get
			Set(ByVal value As String)
				If Not Object.Equals(Me._Commentaire, value) Then
					OnPropertyChanging("Commentaire")
					Me._Commentaire = value
					OnPropertyChanged("Commentaire")
				End If
			End Set
		End Property
		Private _Commentaire As String

		''' <summary>
		''' Facture
		''' </summary>
		Public ReadOnly Property Facture() As Facture
			Get
				' Lazy load: the first access queries the database, and later accesses reuse the
				' result until the invoice code changes.
				Me.LoadRelatedFacture()
				Return Me._Facture
			End Get
		End Property
		Private _Facture As Facture
		Friend Sub InvalidateLoadedFacture()
			Me._Loaded_Facture = False
			Me._Facture = Nothing
		End Sub
		Private _Loaded_Facture As Boolean
		Private Sub LoadRelatedFacture()
			If (Me._Loaded_Facture) Then Exit Sub
			' The flag is set even when Load returns Nothing, so a missing invoice is not queried
			' again on each access.
			Me._Facture = Facture.Load(Me._CdFacture)
			Me._Loaded_Facture = True
		End Sub

#End Region

#Region "Méthodes de mise à jour des données spécifiques"

		''' <summary>
		''' Mise à jour des montants à partir d'un montant
		''' </summary>
		Public Sub MajDiminution(ByVal mt As Montant)

			' Nothing is ignored and leaves the current amounts in place.
			If Not (mt Is Nothing) Then
				Me.Total = mt
			End If

		End Sub

		''' <summary>
		''' Mise à jours des montant à partir d'un montant cvo
		''' </summary>
		Public Sub MajDiminution(ByVal mtCvo As MontantCvo)

			If Not (mtCvo Is Nothing) Then
				' The amount and the UBE count are set through their properties, so each raises
				' its own change notification.
				Me.Total = mtCvo.Montant
				Me.NombreUbe = mtCvo.TotalUbe
			End If

		End Sub

#End Region

#Region "Méthodes Shared"

		''' <summary>
		''' Lecture synchrone d'une diminution en base de données
		''' </summary>
		''' <param name="idDiminution">Identifiant de la diminution à lire</param>
		''' <returns>DataRow lue ou Nothing si pas de diminution trouvée</returns>
		Private Shared Function ReadData(ByVal idDiminution As Integer) As DataRow

			Return InterServicesDataWorker.NewInstance.GetDataRow(CommandType.StoredProcedure, _
																  "dbo.sp_get_FAC_DIMINUTION", _
																  New SqlParameter("@IdDiminution", idDiminution))

		End Function

		''' <summary>
		''' Chargement d'une diminution spécifique depuis la base de données
		''' </summary>
		''' <param name="idDiminution">Identifiant de la diminution à charger</param>
		''' <returns>Diminution chargée ou Nothing si pas de diminution trouvée</returns>
		Public Shared Function Load(ByVal idDiminution As Integer) As Diminution

			' An identifier of zero or less belongs to an unsaved reduction; Nothing is returned
			' without a query.
			If (idDiminution <= 0) Then Return Nothing

			Dim dRow As DataRow = Diminution.ReadData(idDiminution)

			Return If(dRow Is Nothing, Nothing, New Diminution(dRow, 1))

		End Function

#End Region

	End Class

	''' <summary>
	''' Collection fortement typée des diminution associées à une facture
	''' </summary>
	<Serializable()>
	Public NotInheritable Class DiminutionCollection
		Inherits BaseUpdatableDataEntityCollection(Of Diminution)

#Region "Constructeurs / Destructeur"

		''' <summary>
		''' Constructeur par défaut
		''' </summary>
		Private Sub New()
		End Sub

		''' <summary>
		''' Saves of the collection go through the same data worker as the single entity.
		''' </summary>
		Protected Overrides ReadOnly Property UpdateDataWorker() As DBWorker
			Get
				Return InterServicesDataWorker.NewInstance()
			End Get
		End Property

		''' <summary>
		''' Constructeur spécifique de désérialisation
		''' </summary>
		Private Sub New(ByVal info As Runtime.Serialization.SerializationInfo, _
						ByVal context As Runtime.Serialization.StreamingContext)

			MyBase.New(info, context)

		End Sub

		''' <summary>
		''' Désérialisation
		''' </summary>
		''' <param name="info">Conteneur des données od sérialisation</param>
		''' <param name="context">Source et destination de l'objet sérialisé</param>
		<System.Security.SecurityCritical()>
		Public Overrides Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
			MyBase.GetObjectData(info, context)
		End Sub

		''' <summary>
		''' Création d'une nouvelle instance
		''' </summary>
		Public Shared Function NewInstance() As DiminutionCollection

			Return New DiminutionCollection

		End Function

		''' <summary>
		''' Création d'une nouvelle instance remplie à partir de l'instance du résultat
		''' </summary>
		Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of Diminution)) As DiminutionCollection

			Dim newDiminutionCollection As DiminutionCollection = DiminutionCollection.NewInstance()

			' The collection is filled from the query result supplied by the caller, not from the
			' database.
			newDiminutionCollection.InitializeCollection(queryResult)

			Return newDiminutionCollection

		End Function

#End Region

#Region "Méthodes de chargement des données"

		''' <summary>
		''' Lecture synchrone des diminution associés à cette facture
		''' </summary>
		''' <returns>Diminutions dans un DataTable</returns>
		''' <param name="fact">Facture dont il fait lire les diminutions associés</param>
		''' <exception cref="ArgumentNullException">fact</exception>
		Public Shared Function Load(ByVal fact As Facture) As DiminutionCollection

			' No progress handler is connected for this overload.
			Return DiminutionCollection.LoadFact(fact, Nothing)

		End Function

		''' <summary>
		''' Lecture synchrone des diminution associés à cette facture
		''' </summary>
		''' <returns>Diminutions dans un DataTable</returns>
		''' <param name="fact">Facture dont il fait lire les diminutions associés</param>
		''' <param name="handler">Gestionnnaire de réception d'événements pour la gestion longue des données</param>
		Public Shared Function Load(ByVal fact As Facture, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As DiminutionCollection

			Return DiminutionCollection.LoadFact(fact, handler)

		End Function

		''' <summary>
		''' Lecture synchrone des diminutions associés à une facture
		''' </summary>
		''' <param name="fact">Facture dont il fait lire les diminutions associés</param>
		''' <param name="handler">Gestionnnaire de réception d'événements pour la gestion longue des données</param>
		''' <returns>Diminutions dans un DataTable</returns>
		''' <exception cref="ArgumentNullException">Si <paramref name="fact"/> est null</exception>
		Private Shared Function LoadFact(ByVal fact As Facture, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As DiminutionCollection

			' A null invoice is an error. An unsaved invoice, with an identifier of zero or less,
			' returns Nothing instead of an empty collection.
			If (fact Is Nothing) Then Throw New ArgumentNullException("fact")

			'Si l'identifiant est <= 0 = objet non encore sauvegardé : ==> Aucune facture à lire en BDD !
			If (fact.IdFacture <= 0) Then Return Nothing

			' The handler is connected before the query and disconnected after it, so progress
			' events are reported for this load only.
			Dim worker As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
			Dim result As New DiminutionCollection
			Dim dTable As DataTable

			'Connexion des gestionnaires d'événémnets
			BaseDataEntityCollection(Of Diminution).ConnectDataProcessingEvents(result, worker, handler)

			'Obtention des données
			dTable = worker.GetDataTable(handler, _
											CommandType.StoredProcedure, _
											"dbo.sp_getcol_FAC_DIMINUTION", _
											New SqlParameter("@CdFacture", fact.IdFacture))

			' Callers must expect Nothing either for an unsaved invoice or when no table comes
			' back.
			If (dTable Is Nothing) Then
				result = Nothing
			Else
				'Chargement des données
				result.Fill(True, _
							False, _
							dTable)
			End If

			'Déconnexion des gestionnaires d'événémnets
			BaseDataEntityCollection(Of Diminution).DisconnectDataProcessingEvents(result, worker, handler)

			' Result is Nothing, or a collection filled from the table, which is empty when the
			' invoice has no reductions.
			Return result

		End Function

#End Region

	End Class
End Namespace
