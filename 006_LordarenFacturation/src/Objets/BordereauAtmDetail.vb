' Represents the detail of one ATM bordereau for one year, with a CVO balance that is loaded on
' demand. Every IEntityCvo amount reads the BilanCvo property, so the first such read triggers
' LoadRelatedBilanCvo. Rows are read and written through stored procedures, and an insert returns
' its new key in an InputOutput parameter. The save hooks keep the balance in step with the
' detail: it is created and saved after adding, saved before modifying or deleting when dirty, and
' deleted before the detail is deleted. The file also defines a collection loaded per bordereau, a
' dictionary keyed by year, and event arguments that carry a copy of a bordereau.
Imports System.Runtime.Serialization
Imports Lordaren.InterServices.Data
Imports Lordaren.Core.Objets
Imports GallaTor.Objets
Imports GallaTor.FastSerializer
Imports GallaTor.Data
Imports System.ComponentModel
Imports GallaTor.Objets.Core
Imports Lordaren.InterServices.Objets
Imports GallaTor.Data.SqlServer
Imports Microsoft.Data.SqlClient
Imports Lordaren.Elections.Objets
Imports GallaTor.Objets.References
Imports GallaTor.Extensions

Namespace Objets

	''' <summary>Représente un détail de bordereau ATM</summary>
	<Serializable()> _
	Public NotInheritable Class BordereauAtmDetail
		Inherits BaseLordarenUpdatableDataEntity
		Implements GallaTor.Objets.Core.ICopyable(Of Facturation.Objets.BordereauAtmDetail)
		Implements IEntityCvo

#Region " Constructeurs "

		''' <summary>
		''' Creates a new detail for a bordereau and a year. The fields are set directly, which
		''' bypasses the property setters and their change notifications.
		''' </summary>
		Public Sub New(ByVal bordAtm As Facturation.Objets.BordereauAtm, ByVal an As GallaTor.Objets.References.Annee)
			MyBase.New(Lordaren.Core.Objets.RegleAutorisationEntite.AllesToutAutorise, Lordaren.Core.Objets.RegleAutorisationEntite.AjoutAutorise, Lordaren.Core.Objets.RegleAutorisationEntite.ModificationAutorisee, Lordaren.Core.Objets.RegleAutorisationEntite.SuppressionAutorisee)
			If bordAtm Is Nothing Then Throw New System.ArgumentNullException("bordAtm")
			If an Is Nothing Then Throw New System.ArgumentNullException("an")
			_CdBordereauATM = bordAtm.IdBordereauAtm
			_BordereauATM = bordAtm
			_Annee = an
		End Sub

		''' <summary>
		''' Row-based constructor; Load calls it with row position 1.
		''' </summary>
		Private Sub New(ByVal dRow As System.Data.DataRow, ByVal rowPosition As Integer)
			MyBase.New(Lordaren.Core.Objets.RegleAutorisationEntite.AllesToutAutorise, Lordaren.Core.Objets.RegleAutorisationEntite.AjoutAutorise, Lordaren.Core.Objets.RegleAutorisationEntite.ModificationAutorisee, Lordaren.Core.Objets.RegleAutorisationEntite.SuppressionAutorisee, dRow, rowPosition)
		End Sub

		Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
			MyBase.New(info, context)
		End Sub

#End Region

#Region " Serialisation binaire "

		<System.Security.SecurityCritical()> _
		Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.GetObjectData(info, context)
		End Sub

		''' <summary>
		''' The field order written here must match the read order in InternalDeserializeOwnedData
		''' exactly. The lazy-load flag and the balance are included, so a deserialized detail keeps
		''' an already loaded balance and does not query it again.
		''' </summary>
		Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
			If writer Is Nothing Then Throw New System.ArgumentNullException("writer")
			MyBase.InternalSerializeOwnedData(writer, context)
			writer.WriteOptimized(_CdBordereauATM)
			writer.WriteObject(_BordereauATM)
			writer.WriteObject(_Annee)
			writer.Write(_Loaded_BilanCvo)
			writer.WriteObject(_BilanCvo)
		End Sub

		Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)
			If reader Is Nothing Then Throw New System.ArgumentNullException("reader")
			MyBase.InternalDeserializeOwnedData(reader, context)
			With reader
				' Read with ReadOptimizedInt32 to match the WriteOptimized call used for this
				' integer.
				_CdBordereauATM = .ReadOptimizedInt32
				_BordereauATM = DirectCast(.ReadObject, Facturation.Objets.BordereauAtm)
				_Annee = DirectCast(.ReadObject, GallaTor.Objets.References.Annee)
				_Loaded_BilanCvo = .ReadBoolean
				_BilanCvo = DirectCast(.ReadObject, Facturation.Objets.BilanCvoBordereauAtmDetail)
			End With
		End Sub

#End Region

#Region " Copie "

		''' <summary>
		''' Returns the base class CopyCore result, cast to this type.
		''' </summary>
		Public Shadows Function Copy() As Facturation.Objets.BordereauAtmDetail Implements GallaTor.Objets.Core.ICopyable(Of Facturation.Objets.BordereauAtmDetail).Copy
			Return DirectCast(MyBase.CopyCore(), Facturation.Objets.BordereauAtmDetail)
		End Function

#End Region

#Region " IEntityCvo "

		Public ReadOnly Property TypePiece() As Facturation.Objets.TypeBilanCvo Implements Facturation.Objets.IEntityCvo.TypePiece
			Get
				Return Facturation.Objets.TypeBilanCvo.BordereauAtmDetail
			End Get

		End Property

		Public ReadOnly Property LibelleTypePiece() As String Implements Facturation.Objets.IEntityCvo.LibelleTypePiece
			Get
				Return "Detail Bordereau reversement A.T.M"
			End Get
		End Property

		Public ReadOnly Property DatePiece() As Date Implements Facturation.Objets.IEntityCvo.DatePiece
			Get
				' This piece has no date of its own, so Date.MinValue is returned.
				Return Date.MinValue
			End Get
		End Property

		Public ReadOnly Property LibellePiece() As String Implements Facturation.Objets.IEntityCvo.LibellePiece
			Get
				' For example, bordereau code 42 gives "BordATM(ID:42)-" followed by the year's
				' invariant string form.
				Return "BordATM(ID:{0})-{1}".ToFormatInvariant(Me.CodeBordereauAtm, Me.Annee)
			End Get
		End Property

		Public ReadOnly Property HasCvo() As Boolean Implements Facturation.Objets.IEntityCvo.HasCvo
			Get
				' This and every Cvo property below read BilanCvo, so the first one accessed loads
				' the balance from the database.
				Return Me.BilanCvo.HasCvo
			End Get
		End Property

		Public ReadOnly Property CvoBovin() As Facturation.Objets.MontantCvo Implements Facturation.Objets.IEntityCvo.CvoBovin
			Get
				Return Me.BilanCvo.CvoBovin
			End Get
		End Property

		Public ReadOnly Property CvoForfaitBovin() As Facturation.Objets.MontantCvo Implements Facturation.Objets.IEntityCvo.CvoForfaitBovin
			Get
				Return Me.BilanCvo.CvoForfaitBovin
			End Get
		End Property

		Public ReadOnly Property CvoOvin() As Facturation.Objets.MontantCvo Implements Facturation.Objets.IEntityCvo.CvoOvin
			Get
				Return Me.BilanCvo.CvoOvin
			End Get
		End Property

		Public ReadOnly Property CvoCaprin() As Facturation.Objets.MontantCvo Implements Facturation.Objets.IEntityCvo.CvoCaprin
			Get
				Return Me.BilanCvo.CvoCaprin
			End Get
		End Property

		Public ReadOnly Property CvoOvinCaprin() As Facturation.Objets.MontantCvo Implements Facturation.Objets.IEntityCvo.CvoOvinCaprin
			Get
				Return Me.BilanCvo.CvoOvinCaprin
			End Get
		End Property

		Public ReadOnly Property CvoForfaitOC() As Facturation.Objets.MontantCvo Implements Facturation.Objets.IEntityCvo.CvoForfaitOC
			Get
				Return Me.BilanCvo.CvoForfaitOC
			End Get
		End Property

		Public ReadOnly Property CvoEquin() As Facturation.Objets.MontantCvo Implements Facturation.Objets.IEntityCvo.CvoEquin
			Get
				Return Me.BilanCvo.CvoEquin
			End Get
		End Property

		Public ReadOnly Property CvoVolaille() As Facturation.Objets.MontantCvo Implements Facturation.Objets.IEntityCvo.CvoVolaille
			Get
				Return Me.BilanCvo.CvoVolaille
			End Get
		End Property

		Public ReadOnly Property CvoTotal() As Facturation.Objets.MontantCvo Implements Facturation.Objets.IEntityCvo.CvoTotal
			Get
				Return Me.BilanCvo.CvoTotal
			End Get
		End Property

		Public ReadOnly Property CvoNombreEspeces() As Integer Implements Facturation.Objets.IEntityCvo.CvoNombreEspeces
			Get
				Return Me.BilanCvo.CvoNombreEspeces
			End Get
		End Property

		Public ReadOnly Property EspeceDictionary() As Facturation.Objets.EspeceCvoDictionary Implements Facturation.Objets.IEntityCvo.EspeceDictionary
			Get
				Return Me.BilanCvo.EspeceDictionary
			End Get
		End Property

#End Region

#Region " Propriétés "

		Protected Overrides ReadOnly Property ReloadDataRow() As System.Data.DataRow
			Get
				' Re-reads the row using the current primary key.
				Return BordereauAtmDetail.ReadData(Me.IdBordereauAtmDetail)
			End Get
		End Property

		Protected Overrides ReadOnly Property UpdateDataWorker() As GallaTor.Data.DBWorker
			Get
				Return InterServicesDataWorker.NewInstance()
			End Get
		End Property

#End Region

#Region " Membres de BaseDataEntity "

		''' <summary>
		''' Called to fill the entity from a database row.
		''' </summary>
		Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As System.Data.DataRow, ByVal rowPosition As System.Int32)
			If dRow Is Nothing Then Throw New System.ArgumentNullException("dRow")
			' The database key becomes the primary key, which IdBordereauAtmDetail reads back.
			MyBase.SetObjectDatabasePrimaryKeyValue(CInt(dRow("IDBordereauATMDetail")))
			_CdBordereauATM = CInt(dRow("CdBordereauATM"))
			' Loads the full bordereau for each row, which costs one extra query per detail
			' filled.
			_BordereauATM = Facturation.Objets.BordereauAtm.Load(_CdBordereauATM)
			_Annee = New GallaTor.Objets.References.Annee(dRow.Item("CdAnnee").ToString)
			' Resets the flag so the balance is fetched on first access rather than while filling.
			_Loaded_BilanCvo = False
		End Sub

		''' <summary>La clé créée revient dans IdBordereauAtmDetail.</summary>
		Protected Overrides Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean
			' On insert the key is sent as DBNull; otherwise the current id is sent. After an
			' insert the procedure's output value is read back from the same parameter.
			Dim pIdBordereauAtmDetail As New SqlParameter("@IDBordereauATMDetail", SqlDbType.Int) With {.Direction = ParameterDirection.InputOutput, .Value = If(mode = ModeInsert, CObj(DBNull.Value), CObj(Me.IdBordereauAtmDetail))}
			' The mode is sent as a single character and the year in its two-digit form as
			' CHAR(2).
			Dim qr = ExecuteNonQuery(CommandType.StoredProcedure, "dbo.Action_FAC_BORDEREAU_ATM_DETAIL",
									 New SqlParameter("@MODE", SqlDbType.Char, 1) With {.Value = FillParameter(mode)},
									 pIdBordereauAtmDetail,
									 New SqlParameter("@CdBordereauATM", SqlDbType.Int) With {.Value = FillParameter(_CdBordereauATM)},
									 New SqlParameter("@CdAnnee", SqlDbType.Char, 2) With {.Value = FillParameter(_Annee.Notation2Chiffres)})
			Dim success As Boolean = ProcessEntityWithUpdateResults(qr)
			' The generated key is applied only for a successful insert that returned a non-null
			' value; updates and deletes keep the existing key.
			If success AndAlso mode = ModeInsert AndAlso pIdBordereauAtmDetail.Value IsNot Nothing AndAlso pIdBordereauAtmDetail.Value IsNot DBNull.Value Then
				MyBase.SetObjectDatabasePrimaryKeyValue(CInt(pIdBordereauAtmDetail.Value))
			End If
			Return success
		End Function

		Protected Overrides Function DependanceUpdateAfterAdding() As Boolean
			' The balance is built after the insert so it can refer to this detail's new id. It is
			' saved only when it holds CVO amounts, and a failed save returns False instead of
			' running the base hook.
			_BilanCvo = New BilanCvoBordereauAtmDetail(Me)
			If _BilanCvo.HasCvo AndAlso Not _BilanCvo.SaveToDatabase Then
				Return False
			Else
				Return MyBase.DependanceUpdateAfterAdding
			End If
		End Function

		Protected Overrides Function DependanceUpdateBeforeModifying() As Boolean
			' Reading BilanCvo here loads the balance if it was never loaded. It is saved only
			' when it is both dirty and has CVO amounts, and a failure stops the update.
			If Me.BilanCvo IsNot Nothing AndAlso Me.BilanCvo.IsDirty AndAlso Me.BilanCvo.HasCvo AndAlso Not Me.BilanCvo.SaveToDatabase Then
				Return False
			Else
				Return MyBase.DependanceUpdateBeforeModifying
			End If
		End Function

		Protected Overrides Function DependanceUpdateBeforeDeleting() As Boolean
			' Unlike the modify hook, a dirty balance is saved whether or not it has CVO amounts.
			If Me.BilanCvo IsNot Nothing AndAlso Me.BilanCvo.IsDirty AndAlso Not Me.BilanCvo.SaveToDatabase Then
				Return False
			Else
				Return MyBase.DependanceUpdateBeforeDeleting
			End If
		End Function

		''' <summary>
		''' Rules are checked in order, and only the first failing rule shows a warning and sets
		''' Validated to False.
		''' </summary>
		Protected Overrides Sub OnValidating(ByVal e As GallaTor.Objets.Core.ValidatingEventArgs)
			If e Is Nothing Then Throw New System.ArgumentNullException("e")
			MyBase.OnValidating(e)

			If _CdBordereauATM = 0 Then
				GallaTor.UI.Core.UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le code du bordereau ATM de ce détail ATM est obligatoire !")
				e.Validated = False
			ElseIf _Annee Is Nothing Then
				GallaTor.UI.Core.UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "L'annee de ce détail ATM est obligatoire !")
				e.Validated = False
			ElseIf Me.DataState = GallaTor.Objets.Core.DataState.Inserting AndAlso BordereauAtmDetail.IdExists(Me.CodeBordereauAtm, Me.Annee) Then
				GallaTor.UI.Core.UserMessage.MessageWarning(WarnTitleSaisieNonValide, "L'année '{0}' n'est pas valide pour ce détail car elle est déjà utilisé pour le bordereau ATM n°{1} !".ToFormatInvariant(Me.Annee.Notation4Chiffres, Me.CodeBordereauAtm))
				e.Validated = False
			End If
		End Sub

#End Region

#Region " Surcharge de SetAsDeleted "

		''' <summary>
		''' The balance is deleted first unless it is still in the Inserting state, meaning it was
		''' never saved. If that delete fails, the detail is not deleted.
		''' </summary>
		Public Overrides Function Delete() As Boolean
			If Me.BilanCvo IsNot Nothing AndAlso Me.BilanCvo.DataState <> GallaTor.Objets.Core.DataState.Inserting AndAlso Not Me.BilanCvo.Delete Then
				Return False
			Else
				Return MyBase.Delete()
			End If
		End Function

#End Region

#Region " Membre de EntiteMetier "

		Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
			Get
				' The business identity is the primary key as an invariant number string.
				Return Me.IdBordereauAtmDetail.ToNumberInvariantString()
			End Get
		End Property

		Public Overrides ReadOnly Property TypeEntiteMetier() As String
			Get
				Return "Détail de bordereau ATM"
			End Get
		End Property

#End Region

#Region " Propriétés métiers "

		Public ReadOnly Property IdBordereauAtmDetail() As Integer
			Get
				' Casts the base primary key value to Integer.
				Return CInt(DatabasePrimaryKeyValue)
			End Get
		End Property

		Private _CdBordereauATM As Integer
		Private _BordereauATM As Facturation.Objets.BordereauAtm
		''' <summary>
		''' Setting the bordereau also updates the stored code and the base Organisme. Nothing
		''' resets both to 0 and Nothing.
		''' </summary>
		Public Property BordereauAtm() As Facturation.Objets.BordereauAtm
			Get
				Return _BordereauATM
			End Get

			Set(ByVal value As Facturation.Objets.BordereauAtm)
				' Assigning an equal value raises no change events.
				If Object.Equals(_BordereauATM, value) Then Exit Property
				MyBase.OnPropertyChanging("BordereauAtm", "CodeBordereauAtm")
				_BordereauATM = value
				If value Is Nothing Then
					_CdBordereauATM = 0
					MyBase.Organisme = Nothing
				Else
					_CdBordereauATM = value.IdBordereauAtm
					MyBase.Organisme = Me.BordereauAtm.Organisme
				End If
				MyBase.OnPropertyChanged("BordereauAtm", "CodeBordereauAtm")
			End Set
		End Property

		''' <summary>Retourne ou définit le code du bordereau ATM</summary>
		Public Property CodeBordereauAtm() As Integer
			Get
				Return _CdBordereauATM
			End Get

			Set(ByVal value As Integer)
				' The bordereau is looked up in the database on every change of code. If it is not
				' found, BordereauAtm and Organisme become Nothing while the stored code keeps its
				' old value. For example, with code 5, assigning a code that loads nothing leaves
				' CodeBordereauAtm at 5 with no bordereau.
				If Object.Equals(_CdBordereauATM, value) Then Exit Property
				MyBase.OnPropertyChanging("BordereauAtm", "CodeBordereauAtm")
				_BordereauATM = Facturation.Objets.BordereauAtm.Load(value)
				If _BordereauATM Is Nothing Then
					MyBase.Organisme = Nothing
				Else
					MyBase.Organisme = BordereauAtm.Organisme
				End If

				'Verification de l'existence du bordereau avant affectation
				If _BordereauATM IsNot Nothing Then
					_CdBordereauATM = value
				End If

				MyBase.OnPropertyChanged("BordereauAtm", "CodeBordereauAtm")
			End Set
		End Property

		''' <summary>Retourne ou définit l'année du détail ATM</summary>
		Private _Annee As GallaTor.Objets.References.Annee
		Public Property Annee() As GallaTor.Objets.References.Annee
			Get
				Return _Annee
			End Get

			Set(ByVal value As GallaTor.Objets.References.Annee)
				' An equal year raises no change events.
				If Object.Equals(_Annee, value) Then Exit Property
				MyBase.OnPropertyChanging("Annee")

				_Annee = value

				MyBase.OnPropertyChanged("Annee")
			End Set
		End Property


#End Region

#Region " Propriétés orientées entités enfants "

		Private _BilanCvo As Facturation.Objets.BilanCvoBordereauAtmDetail
		''' <summary>
		''' Each read calls LoadRelatedBilanCvo, which queries only while the loaded flag is False.
		''' </summary>
		Public ReadOnly Property BilanCvo() As Facturation.Objets.BilanCvoBordereauAtmDetail
			Get
				LoadRelatedBilanCvo(False)
				Return _BilanCvo
			End Get
		End Property

		Private _Loaded_BilanCvo As Boolean
		''' <summary>
		''' Loads the balance at most once until the flag is reset. When bRefreshBilan is True, an
		''' existing balance is updated from this detail's current values.
		''' </summary>
		Private Sub LoadRelatedBilanCvo(ByVal bRefreshBilan As Boolean)
			If Not _Loaded_BilanCvo Then
				' Every property that depends on the balance is announced as changing before the
				' load and as changed after it.
				Dim aProperties As String() = {"BilanCvo", _
																"HasCvo", _
																"CvoTotal", _
																"CvoBovin", _
																"CvoForfaitBovin", _
																"CvoOvin", _
																"CvoCaprin", _
																"CvoForfaitOC", _
																"CvoOvinCaprin", _
																"CvoEquin", _
																"CvoVolaille"}
				MyBase.OnPropertyChanging(aProperties)
				' The balance is looked up by this detail's id. If none exists, a new one is built
				' from the detail, and the refresh step applies only to a balance that already
				' existed.
				_BilanCvo = BilanCvoBordereauAtmDetail.Load(Me.IdBordereauAtmDetail)
				If _BilanCvo Is Nothing Then
					_BilanCvo = New BilanCvoBordereauAtmDetail(Me)
				ElseIf bRefreshBilan Then
					_BilanCvo.IntegrerModificationDetail(Me)
				End If
				_Loaded_BilanCvo = True
				' A dirty balance raises the normal change notification. Otherwise the
				' notification variant that keeps the data state is used.
				If _BilanCvo.IsDirty Then
					MyBase.OnPropertyChanged(aProperties)
				Else
					MyBase.OnPropertyChangedWithKeepDatastate(aProperties)
				End If
			End If
		End Sub


		''' <summary>
		''' Clears the loaded flag and reloads with refresh, so an existing balance takes in the
		''' detail's current values.
		''' </summary>
		Public Sub RefreshBilanCvo()
			_Loaded_BilanCvo = False
			LoadRelatedBilanCvo(True)
		End Sub


#End Region

#Region " Implementations métiers "

		'Custom Load ADO.NET
		Private Shared Function ReadData(ByVal idBordereauAtmDetail As Integer) As System.Data.DataRow
			Dim idw As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
			' Reads a single row by detail id through the stored procedure.
			Return idw.GetDataRow(CommandType.StoredProcedure, "dbo.sp_get_FAC_BORDEREAU_ATM_DETAIL", New SqlParameter("IDBordereauAtmDetail", idBordereauAtmDetail))
		End Function

		Public Shared Function Load(ByVal idBordereauAtmDetail As Integer) As Facturation.Objets.BordereauAtmDetail
			' Zero or negative ids return Nothing without querying. Nothing is also returned when
			' no row is found.
			If idBordereauAtmDetail <= 0 Then Return Nothing
			Dim dRow As System.Data.DataRow = ReadData(idBordereauAtmDetail)
			If dRow Is Nothing Then
				Return Nothing
			Else
				Return New Facturation.Objets.BordereauAtmDetail(dRow, 1)
			End If
		End Function


		''' <summary>
		''' Checks the arguments, then delegates using the bordereau's id.
		''' </summary>
		Public Shared Function IdExists(ByVal bordAtm As Facturation.Objets.BordereauAtm, ByVal an As GallaTor.Objets.References.Annee) As Boolean
			If bordAtm Is Nothing Then Throw New System.ArgumentNullException("bordAtm")
			If an Is Nothing Then Throw New System.ArgumentNullException("an")
			Return IdExists(bordAtm.IdBordereauAtm, an)
		End Function

		Public Shared Function IdExists(ByVal cdBordereauAtm As Integer, ByVal an As GallaTor.Objets.References.Annee) As Boolean
			If an Is Nothing Then Throw New System.ArgumentNullException("an")
			Dim idw As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
			' The scalar result is cast to Integer, and any value above zero means a detail
			' already exists for that bordereau and year.
			Return CType(idw.ExecuteScalar(CommandType.StoredProcedure, _
					"dbo.sp_getexists_FAC_BORDEREAU_ATM_DETAIL", _
					New SqlParameter("@CdBordereauATM", cdBordereauAtm), _
					New SqlParameter("@CdAnnee", an.Notation2Chiffres)), Integer) > 0
		End Function

#End Region

	End Class

	''' <summary>Collection de BordereauAtmDetail</summary>
	<Serializable()> _
	Public NotInheritable Class BordereauAtmDetailCollection
		Inherits BaseUpdatableDataEntityCollection(Of Facturation.Objets.BordereauAtmDetail)

#Region " Constructeurs "

		''' <summary>
		''' Private, so callers must use NewInstance or Load.
		''' </summary>
		Private Sub New()
			MyBase.New()
		End Sub

#End Region

#Region " Serialisation binaire "

		Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
			MyBase.New(info, context)
		End Sub

		<System.Security.SecurityCritical()> _
		Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.GetObjectData(info, context)
		End Sub

#End Region

#Region " Implémentations par défauts "

		''' <summary>Create a new BordereauAtmDetailCollection</summary>
		Public Shared Shadows Function NewInstance() As Facturation.Objets.BordereauAtmDetailCollection
			Return New Facturation.Objets.BordereauAtmDetailCollection()
		End Function

		''' <summary>Create a new BordereauAtmDetailCollection from query result</summary>
		Public Shared Shadows Function NewInstance(ByVal queryResult As IEnumerable(Of Facturation.Objets.BordereauAtmDetail)) As Facturation.Objets.BordereauAtmDetailCollection
			Dim oColl As Facturation.Objets.BordereauAtmDetailCollection = BordereauAtmDetailCollection.NewInstance()
			oColl.InitializeCollection(queryResult)
			Return oColl
		End Function

#End Region

#Region " Chargements "

		''' <summary>
		''' Both Load overloads require a bordereau and load by its id; this one passes no handler.
		''' </summary>
		Public Shared Function Load(ByVal bordAtm As Facturation.Objets.BordereauAtm) As BordereauAtmDetailCollection
			If bordAtm Is Nothing Then Throw New System.ArgumentNullException("bordAtm")
			Return LoadBordereauVersion(bordAtm.IdBordereauAtm, Nothing)
		End Function

		Public Shared Function Load(ByVal bordAtm As Facturation.Objets.BordereauAtm, handler As EventHandler(Of DataProcessingEventArgs)) As BordereauAtmDetailCollection
			If bordAtm Is Nothing Then Throw New System.ArgumentNullException("bordAtm")
			Return LoadBordereauVersion(bordAtm.IdBordereauAtm, handler)
		End Function

		''' <summary>Charge une collection de détails de bordereau ATM</summary>
		Private Shared Function LoadBordereauVersion(ByVal cdBordereauAtm As Integer, _
				handler As EventHandler(Of DataProcessingEventArgs)) As BordereauAtmDetailCollection
			' Same pattern as the bordereau collection load: events are connected before the query
			' and disconnected after filling. A missing table makes the result Nothing.
			Dim idw As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
			Dim oColl As BordereauAtmDetailCollection = BordereauAtmDetailCollection.NewInstance()
			ConnectDataProcessingEvents(oColl, idw, handler)
			Dim dt As DataTable = idw.GetDataTable(handler, CommandType.StoredProcedure, _
					"dbo.sp_getcol_FAC_BORDEREAU_ATM_DETAIL", _
					New SqlParameter("@CdBordereauATM", cdBordereauAtm))
			If dt Is Nothing Then
				oColl = Nothing
			Else
				oColl.Fill(True, False, dt)
			End If
			DisconnectDataProcessingEvents(oColl, idw, handler)
			Return oColl
		End Function

#End Region

#Region " BaseUpdatableDataEntityCollection "

		Protected Overrides ReadOnly Property UpdateDataWorker() As GallaTor.Data.DBWorker
			Get
				' Each read of this property creates a new worker instance.
				Return InterServicesDataWorker.NewInstance()
			End Get
		End Property

#End Region

	End Class

	''' <summary>
	''' Dictionary of a bordereau's details, keyed by their year.
	''' </summary>
	<System.Serializable()> _
	Public NotInheritable Class BordereauAtmDetailDictionary
		Inherits System.Collections.Generic.Dictionary(Of GallaTor.Objets.References.Annee, Facturation.Objets.BordereauAtmDetail)

#Region " Constructeurs "

		Public Sub New()
			MyBase.New()
		End Sub

		''' <summary>
		''' A Nothing argument throws ArgumentNullException. So when the collection load returns
		''' Nothing, the Load methods below throw instead of returning an empty dictionary.
		''' </summary>
		Public Sub New(ByVal queryResult As IEnumerable(Of Facturation.Objets.BordereauAtmDetail))
			MyBase.New()
			If queryResult Is Nothing Then Throw New System.ArgumentNullException("queryResult")
			Dim bordereauDetailOfBordereauEnum As IEnumerator(Of Facturation.Objets.BordereauAtmDetail) = Nothing
			Try
				bordereauDetailOfBordereauEnum = queryResult.GetEnumerator()
				While bordereauDetailOfBordereauEnum.MoveNext
					Dim currentBordAtmDetail As Facturation.Objets.BordereauAtmDetail = bordereauDetailOfBordereauEnum.Current()
					' Dictionary.Add throws when two details have keys that Annee's equality
					' treats as the same year.
					MyBase.Add(currentBordAtmDetail.Annee, currentBordAtmDetail)
				End While
			Finally
				' The enumerator is disposed even when Add throws partway through the loop.
				If Not bordereauDetailOfBordereauEnum Is Nothing Then bordereauDetailOfBordereauEnum.Dispose()
			End Try
		End Sub

#End Region

#Region " Serialisation binaire "

		Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
		End Sub

		<System.Security.SecurityCritical()> _
		Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.GetObjectData(info, context)
		End Sub

#End Region

#Region " Chargement "

		Public Shared Function Load(bordAtm As Facturation.Objets.BordereauAtm) As Facturation.Objets.BordereauAtmDetailDictionary
			If bordAtm Is Nothing Then Throw New System.ArgumentNullException("bordAtm")
			' Loads the bordereau's detail collection with no handler, then indexes it by year.
			Dim collBordereauDetail As Facturation.Objets.BordereauAtmDetailCollection = BordereauAtmDetailCollection.Load(bordAtm, Nothing)
			Return New Facturation.Objets.BordereauAtmDetailDictionary(collBordereauDetail)
		End Function

		Public Shared Function Load(bordAtm As Facturation.Objets.BordereauAtm, handler As EventHandler(Of DataProcessingEventArgs)) As Facturation.Objets.BordereauAtmDetailDictionary
			If bordAtm Is Nothing Then Throw New System.ArgumentNullException("bordAtm")
			Dim collBordereauDetail As Facturation.Objets.BordereauAtmDetailCollection = BordereauAtmDetailCollection.Load(bordAtm, handler)
			Return New Facturation.Objets.BordereauAtmDetailDictionary(collBordereauDetail)
		End Function

#End Region

	End Class

	''' <summary>Bordereau ATM updated event argument classes.</summary>
	<System.Diagnostics.DebuggerStepThrough()> _
	Public NotInheritable Class BordereauAtmUpdatedEventArgs
		Inherits System.EventArgs

		Public Sub New(ByVal currentBordAtm As Facturation.Objets.BordereauAtm, ByVal action As GallaTor.Objets.Core.ActionRealiseSurObjet)
			MyBase.New()
			If currentBordAtm Is Nothing Then Throw New System.ArgumentNullException("currentBordAtm")
			' Stores the result of Copy rather than the caller's instance, so later changes to
			' that instance are not made through this event argument.
			_CurrentBordereauAtm = currentBordAtm.Copy()
			' The action value is stored as given, with no check.
			_Action = action
		End Sub

		Private _CurrentBordereauAtm As Facturation.Objets.BordereauAtm
		''' <summary>Current BordereauAtm</summary>
		Public ReadOnly Property CurrentBordereauAtm() As Facturation.Objets.BordereauAtm
			Get
				Return _CurrentBordereauAtm
			End Get
		End Property

		Private _Action As GallaTor.Objets.Core.ActionRealiseSurObjet
		''' <summary>Action realized on object</summary>
		Public ReadOnly Property Action() As GallaTor.Objets.Core.ActionRealiseSurObjet
			Get
				Return _Action
			End Get
		End Property

	End Class

End Namespace
