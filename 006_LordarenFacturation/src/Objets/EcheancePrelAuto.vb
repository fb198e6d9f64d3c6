Imports System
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
Imports System.Data
Imports System.Data.SqlDbType


Namespace Objets
	''' <summary>
	''' Objet métier représentant une echeance de prélévement automatique
	''' </summary>
	<Serializable()>
	Public NotInheritable Class EcheancePrelAuto
		Inherits SqlServerUpdatableDataEntity
		Implements ICopyable(Of EcheancePrelAuto)

#Region "Constructeurs / Destructeurs / Initialize"

		''' <summary>
		''' Constructeur par défaut
		''' </summary>
		Public Sub New()
			MyBase.New()
			' The label reference date defaults to now, so LibelleComplet counts days from today
			' until DateReferenceLibelle is set.
			Me._DtRefLibelle = Date.Now
		End Sub

		''' <summary>
		''' Constructeur depuis les données d'un datarow spécifique
		''' </summary>
		''' <param name="dRow">Ligne de données contenant les colonnes d'informations de l'écheance</param>
		Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)

			MyBase.New(dRow, rowPosition)
			' The reference date is not a database column; loaded rows also start from now.
			Me._DtRefLibelle = Date.Now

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

			' The base data is written first, then the three dates in the order read back by
			' InternalDeserializeOwnedData; both sides must change together.
			MyBase.InternalSerializeOwnedData(writer, context)

			With writer
				.WriteOptimized(Me._DtEchange)
				.WriteOptimized(Me._DtReglement)
				.WriteOptimized(Me._DtRefLibelle)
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
				' Same order as the writes; the reference date is restored here rather than reset
				' to now.
				Me._DtEchange = .ReadOptimizedDateTime()
				Me._DtReglement = .ReadOptimizedDateTime()
				Me._DtRefLibelle = .ReadOptimizedDateTime()
			End With

		End Sub

		''' <summary>
		'''  Méthode de clônage
		''' </summary>
		Public Function Copy() As EcheancePrelAuto Implements ICopyable(Of EcheancePrelAuto).Copy

			Return DirectCast(Me.CopyCore(), EcheancePrelAuto)

		End Function

#End Region

#Region "Méthodes d'accés aux données"

		''' <summary>
		''' Lecture synchronisée des données de l'entité depuis la base de données
		''' </summary>
		Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
			Get
				' The exchange date is the key. If DateEchange has been changed, the reload reads
				' the row for the new date.
				Return ReadData(Me._DtEchange)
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
		''' Enregistrement sur la base de données
		''' Le mode spécifié permet de savoir dans quelle condition est l'entité 
		''' et donc quelle procédure stockée lancer
		''' </summary>
		Protected Overrides Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean
			' The one-character mode comes from the base and tells the stored procedure which
			' operation to run; the reference date is never sent.
			Dim paramMode As New SqlParameter("@MODE", SqlDbType.Char, 1)
			Dim paramDtEchange As New SqlParameter("@DtEchange", SqlDbType.DateTime)
			Dim paramDtReglement As New SqlParameter("@DtReglement", SqlDbType.DateTime)

			paramMode.Value = Me.FillParameter(mode)
			paramDtEchange.Value = Me.FillParameter(Me.DateEchange)
			paramDtReglement.Value = Me.FillParameter(Me.DateReglement)

			Dim result As QueryResult = Me.ExecuteNonQuery(CommandType.StoredProcedure, _
														   "dbo.Action_FAC_PREL_AUTO_ECHEANCE", _
														   paramMode, paramDtEchange, paramDtReglement)

			' Update results from the procedure decide whether the save counts as successful.
			Return Me.ProcessEntityWithUpdateResults(result)

		End Function

		''' <summary>
		''' Remplissage des propriétés de l'entités depuis une ligne de données
		''' </summary>
		Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)

			If (dRow Is Nothing) Then Throw New ArgumentNullException("dRow")

			' Both columns must be non-null; CDate throws on DBNull.
			Me._DtEchange = CDate(dRow("DtEchange"))
			Me._DtReglement = CDate(dRow("DtReglement"))

		End Sub

		''' <summary>
		''' Interception de la validation des données
		''' </summary>
		Protected Overrides Sub OnValidating(ByVal e As ValidatingEventArgs)

			If (e Is Nothing) Then Throw New ArgumentNullException("e")

			MyBase.OnValidating(e)

			' An unset Date equals Date.MinValue, so an unset exchange or settlement date fails
			' here.
			If (Me._DtEchange = Nothing) Then
				UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le date d'échange est obligatoire !")
				e.Validated = False
			ElseIf (Me._DtReglement = Nothing) Then
				UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le date de règlement est obligatoire !")
				e.Validated = False
			ElseIf (Me._DtEchange >= Me._DtReglement) Then
				UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "La date d'échange ne doit pas être supérieure ou égale à la date de règlement !")
				e.Validated = False
			ElseIf (Me.DataState = DataState.Adding AndAlso IdExists(Me._DtEchange)) Then
				UserMessage.MessageWarning(WarnTitleUidExists, "La date d'échange '{0}' n'est pas valide car elle existe déjà !", Me._DtEchange.ToShortDateString())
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
				Return Me.DateEchange.ToShortDateString()
			End Get
		End Property

		''' <summary>
		''' Propriété de libellé de l'entité de données
		''' </summary>
		Public Overrides ReadOnly Property TypeEntiteMetier() As String
			Get
				Return "Echéance de prélèvement automatique"
			End Get
		End Property

		''' <summary>
		''' Date d'échange
		''' </summary>
		Public Property DateEchange() As Date
			Get
				Return Me._DtEchange
			End Get
			Set(ByVal value As Date)
				If Not Object.Equals(Me._DtEchange, value) Then
					OnPropertyChanging("DateEchange")
					' Only the date part is kept, but the equality test uses the raw value.
					' Setting the stored day with a 10:30 time still raises change notifications.
					Me._DtEchange = value.Date
					OnPropertyChanged("DateEchange")
				End If
			End Set
		End Property
		Private _DtEchange As Date

		''' <summary>
		''' Date de règlement
		''' </summary>
		Public Property DateReglement() As Date
			Get
				Return Me._DtReglement
			End Get
			Set(ByVal value As Date)
				If Not Object.Equals(Me._DtReglement, value) Then
					OnPropertyChanging("DateReglement")
					Me._DtReglement = value.Date
					OnPropertyChanged("DateReglement")
				End If
			End Set
		End Property
		Private _DtReglement As Date

		''' <summary>
		''' Libellé complet
		''' </summary>
		Public ReadOnly Property LibelleComplet() As String
			Get
				' Days from the reference date to the exchange date. An exchange 7 days after the
				' reference gives "Prel. 7j"; an exchange before the reference gives a negative
				' count.
				Dim delaiPrelevement As String = (Me._DtEchange.Date - Me._DtRefLibelle.Date).Days.ToNumberInvariantString()
				Return "Prel. {0}j -> Ech: {1} | Regl: {2}".ToFormatInvariant(delaiPrelevement, Me._DtEchange.ToCustomString("ddd dd/MM/yy"), Me._DtReglement.ToCustomString("ddd dd/MM/yy"))
			End Get

		End Property

		''' <summary>
		'''Date d'echange a utiliser pour calculer la différence avec la date de prélèvement
		''' </summary>
		Public Property DateReferenceLibelle() As Date
			Get
				Return Me._DtRefLibelle

			End Get
			Set(value As Date)

				'Verrouillage des différents états de la propriété DataState pour éviter les échanges
				Dim l As Guid = Me.LockDateStateValue()

				'Avant de mettre à jou la valeur de la pros, on annonce la mise à jour de la propriété Libell6 afin de la recalculer au bon moment
				Me.OnPropertyChanging("LibelleComplet")

				' No equality test here: both change notifications are raised on every assignment,
				' even with the same day.
				Me._DtRefLibelle = value.Date

				Me.OnPropertyChanged("LibelleComplet")

				'Déverrouillage les différents états de la propriété DataState, on remet l'état initial de la propriété
				Me.UnlockDataStateValue(l)
			End Set
		End Property
		Private _DtRefLibelle As Date

#End Region

#Region "Méthodes Shared"

		''' <summary>
		''' Lecture synchrone d'une échéance de prélèvement en base de données
		''' </summary>
		''' <returns>DataRow lue ou Nothing si pas d'écheance trouvée</returns>
		Private Shared Function ReadData(ByVal dtEchange As Date) As DataRow

			Return InterServicesDataWorker.NewInstance.GetDataRow(CommandType.StoredProcedure, _
																  "dbo.sp_get_FAC_PREL_AUTO_ECHEANCE", _
																  New SqlParameter("@DtEchange", dtEchange))

		End Function

		''' <summary>
		''' Chargement d'une échéance de prélèvement spécifique depuis la base de données
		''' </summary>
		''' <returns>Echéance chargée ou Nothing si pas d'écheance trouvée</returns>
		Public Shared Function Load(ByVal dtEchange As Date) As EcheancePrelAuto

			' No guard on the date; a date with no stored row returns Nothing.
			Dim dRow As DataRow = EcheancePrelAuto.ReadData(dtEchange)

			Return If(dRow Is Nothing, Nothing, New EcheancePrelAuto(dRow, 1))

		End Function

		''' <summary>
		''' Chargement de la prochaine échéance de prélévement postérieure à la date
		''' </summary>
		''' <returns>Prochiane echéance ou nothing</returns>
		Public Shared Function LoadNext(ByVal dtRech As Date) As EcheancePrelAuto

			' The procedure alone decides which later date counts as next; Nothing is returned
			' when no row comes back.
			Dim dRow As DataRow = InterServicesDataWorker.NewInstance.GetDataRow(CommandType.StoredProcedure, _
																				 "dbo.sp_get_FAC_PREL_AUTO_ECHEANCE_Next", _
																				 New SqlParameter("@DtRech", dtRech))

			Return If(dRow Is Nothing, Nothing, New EcheancePrelAuto(dRow, 1))

		End Function

		''' <summary>
		''' Indique si une date d'échange existe déjà en base de données
		''' </summary>
		''' <param name="dtEchange">Date d'échange à vérifier</param>
		''' <returns>True si la date existe</returns>
		Public Shared Function IdExists(ByVal dtEchange As Date) As Boolean

			' A null scalar converts to 0 and gives False; a DBNull would make CInt throw.
			Dim nbOccur As Integer = CInt(InterServicesDataWorker.NewInstance.ExecuteScalar(CommandType.StoredProcedure, _
																							"dbo.sp_getexists_FAC_PREL_AUTO_ECHEANCE", _
																							New SqlParameter("@DtEchange", dtEchange)))

			Return nbOccur > 0

		End Function

#End Region

	End Class

End Namespace
