' Holds one article line of an order and its typed collection, both read and written through
' stored procedures. Loading sets the line's own key and parent order code, then hands the
' remaining columns to the base article. Saving sends every field to one action procedure, which
' returns the generated key on insert. The two rank values travel only through fast serialization
' and feed the control suffix; no database column here reads or writes them.
#Region "Imports"

Imports System.Data
Imports System.Runtime.Serialization
Imports System.Security
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports Lordaren.InterServices.Data
Imports Lordaren.InterServices.Objets
Imports Microsoft.Data.SqlClient

#End Region

Namespace Objets

	''' <summary>Articles de la commande</summary>
	<Serializable()> _
	Public NotInheritable Class CdeArticle
		Inherits BaseArticle
		Implements ICopyable(Of CdeArticle)

#Region "Fields"

		''' <summary>
		''' Group and article ranks used to build the control suffix. FillEntityFromDataRow and the
		''' save never touch them, so they live only in memory and in serialized data.
		''' </summary>
		Private _RangGroupe As Integer
		Private _RangArticle As Integer

#End Region

#Region "[Construction / Initialisation]"

		Public Sub New()
			MyBase.New(GetType(CdeArticle))
		End Sub

		Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
			MyBase.New(GetType(CdeArticle), dRow, rowPosition)
		End Sub

#End Region

#Region "Serialisation / Deserialisation"

		Private Sub New( _
		  ByVal info As SerializationInfo, _
		  ByVal context As StreamingContext)
			MyBase.New(info, context)
		End Sub

		<SecurityCritical()> _
		Public Overrides Sub GetObjectData( _
		  ByVal info As SerializationInfo, _
		  ByVal context As StreamingContext)
			MyBase.GetObjectData(info, context)
		End Sub

		''' <summary>
		''' Writes the base data first, then the group rank and article rank.
		''' InternalDeserializeOwnedData reads them back in that same order.
		''' </summary>
		Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)

			If writer Is Nothing Then Throw New ArgumentNullException("writer")

			MyBase.InternalSerializeOwnedData(writer, context)

			writer.WriteOptimized(Me.RangGroupe)
			writer.WriteOptimized(Me.RangArticle)

		End Sub

		Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)

			If reader Is Nothing Then Throw New ArgumentNullException("reader")

			MyBase.InternalDeserializeOwnedData(reader, context)

			With reader
				Me.RangGroupe = .ReadOptimizedInt32()
				Me.RangArticle = .ReadOptimizedInt32()
			End With

		End Sub

#End Region

#Region "ICopyable support"

		''' <summary>
		''' Casts the base CopyCore result to the order-line type. The DirectCast throws if another
		''' type comes back.
		''' </summary>
		Public Shadows Function Copy() As CdeArticle Implements ICopyable(Of CdeArticle).Copy
			Return DirectCast(Me.CopyCore(), CdeArticle)
		End Function

#End Region

#Region "DataEntity Implementation"

		''' <summary>
		''' Reload reads the row by IdArticle through the same procedure that Load uses.
		''' </summary>
		Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
			Get
				Return ReadData(Me.IdArticle)
			End Get
		End Property

		Protected Overrides ReadOnly Property UpdateDataWorker() As DBWorker
			Get
				Return InterServicesDataWorker.NewInstance
			End Get
		End Property

		''' <summary>
		''' The key and the parent order code are set before the base fills the remaining columns,
		''' so both are in place while it runs. Both values are cast to Integer, so DBNull in either
		''' column throws.
		''' </summary>
		Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)

			If dRow Is Nothing Then Throw New ArgumentNullException("dRow")

			Me.SetObjectDatabasePrimaryKeyValue(CType(dRow.Item("IdArticleCommande"), Integer))
			Me.InternalParentCode = CType(dRow.Item("CdCommande"), Integer)

			Call MyBase.FillEntityFromDataRow(dRow, rowPosition)

		End Sub

		''' <summary>Mise à jour de l'article de commande par dbo.Action_FAC_CDE_ARTICLE.</summary>
		Protected Overrides Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean
			' On insert the key is sent as DBNull in an InputOutput parameter, so the procedure
			' can write the new key back; on update the current IdArticle selects the row.
			' @NbElement (precision 9, scale 3) holds up to 999999.999 and @TauxRemise (precision
			' 5, scale 4) up to 9.9999.
			Dim pIdArticleCommande As New SqlParameter("@IdArticleCommande", SqlDbType.Int) With {.Direction = ParameterDirection.InputOutput, .Value = If(mode = ModeInsert, DBNull.Value, FillParameter(Me.IdArticle))}
			Dim success As Boolean = ProcessEntityWithUpdateResults(ExecuteNonQuery(CommandType.StoredProcedure, "dbo.Action_FAC_CDE_ARTICLE",
				New SqlParameter("@MODE", SqlDbType.Char, 1) With {.Value = FillParameter(mode)},
				pIdArticleCommande,
				New SqlParameter("@CdCommande", SqlDbType.Int) With {.Value = FillParameter(Me.CodeCommande)},
				New SqlParameter("@NbElement", SqlDbType.Decimal) With {.Precision = 9, .Scale = 3, .Value = FillParameter(Me.NombreElement)},
				New SqlParameter("@CdTarifArticle", SqlDbType.Int) With {.Value = FillParameter(Me.CodeTarifArticle)},
				New SqlParameter("@Observations", SqlDbType.VarChar, 255) With {.Value = FillParameter(Me.Observations)},
				New SqlParameter("@TauxRemise", SqlDbType.Decimal) With {.Precision = 5, .Scale = 4, .Value = FillParameter(Me.TauxRemise)}))
			' Sur une insertion, la procédure rend la clé créée.
			If success AndAlso mode = ModeInsert AndAlso TypeOf pIdArticleCommande.Value Is Integer Then Me.SetObjectDatabasePrimaryKeyValue(pIdArticleCommande.Value)
			' Returns the update result whether or not a key came back.
			Return success
		End Function

		Public Overrides ReadOnly Property TypeEntiteMetier() As String
			Get
				Return "Article d'une commande"
			End Get
		End Property

		''' <summary>
		''' Stored in the base parent code, the same value FillEntityFromDataRow reads from
		''' CdCommande. Change events fire only on a real change.
		''' </summary>
		Public Property CodeCommande() As Integer
			Get
				Return MyBase.InternalParentCode
			End Get
			Set(ByVal value As Integer)
				If Not Object.Equals(MyBase.InternalParentCode, value) Then
					OnPropertyChanging("CodeCommande")
					MyBase.InternalParentCode = value
					OnPropertyChanged("CodeCommande")
				End If
			End Set
		End Property

		''' <summary>
		''' Rank setters raise no change notification, and Browsable(False) hides both ranks from
		''' property grids.
		''' </summary>
		<System.ComponentModel.Browsable(False)> _
		Public Property RangGroupe() As Integer
			Get
				Return _RangGroupe
			End Get
			Set(ByVal value As Integer)
				_RangGroupe = value
			End Set
		End Property

		<System.ComponentModel.Browsable(False)> _
		Public Property RangArticle() As Integer
			Get
				Return _RangArticle
			End Get
			Set(ByVal value As Integer)
				_RangArticle = value
			End Set
		End Property

		''' <summary>
		''' Rebuilt on every read from the two current ranks by the order model helper.
		''' </summary>
		<System.ComponentModel.Browsable(False)> _
		Public ReadOnly Property RangControleSuffix() As String
			Get
				Return ModeleCommande.BonArticle.BuildControleSuffixe(Me.RangGroupe, Me.RangArticle)
			End Get
		End Property

#End Region

#Region "Méthodes statiques"

		Private Shared Function ReadData(ByVal idArticle As Integer) As DataRow
			Const CST_CSTPROC As String = "dbo.sp_get_FAC_CDE_ARTICLE"
			Dim dWorker As SqlServerWorker = InterServicesDataWorker.NewInstance
			Return dWorker.GetDataRow(CommandType.StoredProcedure, CST_CSTPROC, _
			  New SqlParameter("@IdArticleCommande", idArticle))
		End Function

		''' <summary>
		''' A non-positive id returns Nothing without querying, and a missing row also gives
		''' Nothing.
		''' </summary>
		Public Overloads Shared Function Load(ByVal idArticle As Integer) As CdeArticle
			If idArticle <= 0 Then Return Nothing
			Dim rData As DataRow = ReadData(idArticle)
			If rData Is Nothing Then Return Nothing
			Return New CdeArticle(rData, 1)
		End Function

#End Region

	End Class

	''' <summary>Collection de CdeArticle fortement typée.</summary>
	<Serializable()> _
	Public NotInheritable Class CdeArticleCollection
		Inherits BaseUpdatableDataEntityCollection(Of CdeArticle)

#Region "[Construction / Initialisation]"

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

		Private Sub New( _
		  ByVal info As SerializationInfo, _
		  ByVal context As StreamingContext)
			MyBase.New(info, context)
		End Sub

		<SecurityCritical()> _
		Public Overrides Sub GetObjectData( _
		  ByVal info As SerializationInfo, _
		  ByVal context As StreamingContext)
			MyBase.GetObjectData(info, context)
		End Sub

#End Region

#Region "[Méthodes statiques]"

		Public Shared Function NewInstance() As CdeArticleCollection
			Return New CdeArticleCollection()
		End Function

		Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of CdeArticle)) As CdeArticleCollection
			Dim col As CdeArticleCollection = NewInstance()
			col.InitializeCollection(queryResult)
			Return col
		End Function

		''' <summary>
		''' The Commande overloads reject Nothing; all four overloads then pass into Load_Cde with
		''' or without a handler.
		''' </summary>
		Public Overloads Shared Function Load(ByVal cde As Commande) As CdeArticleCollection
			If cde Is Nothing Then Throw New ArgumentNullException("cde")
			Return Load_Cde(cde.IdCommande, Nothing)
		End Function

		Public Overloads Shared Function Load(ByVal cde As Commande, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CdeArticleCollection
			If cde Is Nothing Then Throw New ArgumentNullException("cde")
			Return Load_Cde(cde.IdCommande, handler)
		End Function

		Public Overloads Shared Function Load(ByVal idCommande As Integer) As CdeArticleCollection
			Return Load_Cde(idCommande, Nothing)
		End Function

		Public Overloads Shared Function Load(ByVal idCommande As Integer, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CdeArticleCollection
			Return Load_Cde(idCommande, handler)
		End Function

		''' <summary>
		''' Returns Nothing both for a non-positive order id and when the table is Nothing.
		''' Otherwise the collection is filled while the handler is connected, and the handler is
		''' disconnected before returning.
		''' </summary>
		Private Shared Function Load_Cde(ByVal idCommande As Integer, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CdeArticleCollection

			If idCommande <= 0 Then Return Nothing

			Const CST_CSTPROC As String = "dbo.sp_getcol_FAC_CDE_ARTICLE"
			Dim dworker As InterServicesDataWorker = InterServicesDataWorker.NewInstance
			Dim col As CdeArticleCollection = CdeArticleCollection.NewInstance
			ConnectDataProcessingEvents(col, dworker, handler)

			Dim dTable As DataTable = dworker.GetDataTable(handler, _
			  CommandType.StoredProcedure, CST_CSTPROC, _
			  New SqlParameter("@CdCommande", idCommande))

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
