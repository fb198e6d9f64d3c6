Imports System.Data.Common
Imports GallaTor.Objets.Core

Namespace GallaTor.Data

	''' <summary>
	''' Base des workers : exécute des commandes sur une base au travers du client ADO.NET de son
	''' moteur. Chaque commande ouvre sa connexion et la referme, sauf pendant une transaction
	''' ouverte par <see cref="BeginTransaction"/>, où toutes les commandes du worker passent par la
	''' connexion de la transaction.
	''' Une commande en échec ne lève pas d'exception : elle déclenche ExecQueryError et rend un
	''' résultat d'échec (QueryResult.Success = False, ou Nothing pour les lectures).
	''' </summary>
	Public MustInherit Class DBWorker
		Implements IDisposable, IDataProcesssingEvents, IDatabaseTransaction

		Private _ChaineConnexion As String
		Private ReadOnly _DatabaseName As String
		Private ReadOnly _Schema As String
		Private _CommandTimeout As Integer = 30

		' Transaction en cours : une seule transaction réelle par worker ; les BeginTransaction
		' imbriqués rendent des identifiants qui s'y rattachent.
		Private ReadOnly _Lock As New Object
		Private _TxConnection As DbConnection
		Private _Tx As DbTransaction
		Private ReadOnly _TxIds As New List(Of Guid)

		Private _ExecutingCount As Integer
		Private _LoadingCount As Integer


#Region " Events "
		Public Event DataProcessingEventOccured As EventHandler(Of DataProcessingEventArgs) Implements IDataProcesssingEvents.DataProcessingEventOccured
		Public Event BeginExecQuery As EventHandler(Of BeginExecQueryEventArgs) Implements IDataQueryExecEvents.BeginExecQuery
		Public Event EndExecQuery As EventHandler(Of EndExecQueryEventArgs) Implements IDataQueryExecEvents.EndExecQuery
		Public Event ExecQueryError As EventHandler(Of ExecQueryErrorEventArgs) Implements IDataQueryExecEvents.ExecQueryError
		Public Event BeginLoadData As EventHandler(Of BeginLoadDataEventArgs) Implements IDataLoading.BeginLoadData
		Public Event DataLoading As EventHandler(Of DataLoadingEventArgs) Implements IDataLoading.DataLoading
		Public Event EndLoadData As EventHandler(Of EndLoadDataEventArgs) Implements IDataLoading.EndLoadData
#End Region


#Region " Constructors "
		''' <summary>
		''' La chaîne de connexion peut être vide (workers dont la source est fixée plus tard par
		''' <see cref="ChaineConnexion"/>).
		''' </summary>
		Protected Sub New(ByVal sCnxString As String, ByVal sDatabaseName As String, ByVal schema As String)
			Me._ChaineConnexion = sCnxString
			Me._DatabaseName = sDatabaseName
			Me._Schema = schema
		End Sub
#End Region


#Region " Properties "
		Public Property ChaineConnexion As String
			Get
				Return Me._ChaineConnexion
			End Get
			Set(ByVal value As String)
				SyncLock Me._Lock
					If (Me._Tx IsNot Nothing) Then
						Throw New InvalidOperationException("La chaîne de connexion ne peut pas changer pendant une transaction.")
					End If
					Me._ChaineConnexion = value
				End SyncLock
			End Set
		End Property

		Public ReadOnly Property DatabaseName As String
			Get
				Return Me._DatabaseName
			End Get
		End Property

		Public ReadOnly Property Schema As String
			Get
				Return Me._Schema
			End Get
		End Property

		''' <summary>
		''' Serveur lu dans la chaîne de connexion (clé Data Source, Server ou Host), ou chaîne vide.
		''' </summary>
		Public Overridable ReadOnly Property Serveur As String
			Get
				If (String.IsNullOrEmpty(Me._ChaineConnexion)) Then Return String.Empty

				Dim builder As New DbConnectionStringBuilder() With {.ConnectionString = Me._ChaineConnexion}
				For Each key As String In New String() {"Data Source", "Server", "Host"}
					Dim value As Object = Nothing
					If (builder.TryGetValue(key, value)) Then Return Convert.ToString(value, Globalization.CultureInfo.InvariantCulture)
				Next
				Return String.Empty
			End Get
		End Property

		''' <summary>
		''' Délai d'exécution des commandes, en secondes.
		''' </summary>
		Public Property CommandTimeout As Integer
			Get
				Return Me._CommandTimeout
			End Get
			Set(ByVal value As Integer)
				If (value < 0) Then Throw New ArgumentOutOfRangeException("value")
				Me._CommandTimeout = value
			End Set
		End Property

		Public ReadOnly Property IsExecutingQuery As Boolean Implements IDataQueryExecEvents.IsExecutingQuery
			Get
				Return (Threading.Volatile.Read(Me._ExecutingCount) > 0)
			End Get
		End Property

		Public ReadOnly Property IsDataLoading As Boolean Implements IDataLoading.IsDataLoading
			Get
				Return (Threading.Volatile.Read(Me._LoadingCount) > 0)
			End Get
		End Property

		''' <summary>
		''' Vrai entre BeginTransaction et la fin de la transaction.
		''' </summary>
		Public ReadOnly Property IsInTransaction As Boolean Implements IDatabaseTransaction.IsTransactionRunning
			Get
				SyncLock Me._Lock
					Return (Me._Tx IsNot Nothing)
				End SyncLock
			End Get
		End Property
#End Region


#Region " Engine-specific "
		''' <summary>
		''' Nouvelle connexion (non ouverte) du client du moteur, sur la chaîne donnée.
		''' </summary>
		Protected MustOverride Function CreateConnection(ByVal connectionString As String) As DbConnection

		''' <summary>
		''' Adaptateur du client du moteur, pour remplir les DataTable.
		''' </summary>
		Protected MustOverride Function CreateDataAdapter() As DbDataAdapter

		''' <summary>
		''' Nom de la propriété de la base qui porte la version du schéma (vide : pas de version).
		''' </summary>
		Protected MustOverride Function FindDatabaseVersionPropertyName() As String

		''' <summary>
		''' Nom de la propriété de la base qui porte la date de dernière mise à jour du schéma.
		''' </summary>
		Protected MustOverride Function FindDatabaseUpdateDatePropertyName() As String

		''' <summary>
		''' Lit la version du schéma dans la base. Les moteurs qui ne stockent pas de version
		''' lèvent NotSupportedException.
		''' </summary>
		Public Overridable Function GetDatabaseVersion() As DBVersion
			Throw New NotSupportedException("La base '" & Me._DatabaseName & "' ne porte pas de numéro de version.")
		End Function

		Friend Function GetVersionPropertyName() As String
			Return Me.FindDatabaseVersionPropertyName()
		End Function

		Friend Function GetUpdateDatePropertyName() As String
			Return Me.FindDatabaseUpdateDatePropertyName()
		End Function
#End Region


#Region " Connection test "
		''' <summary>
		''' Ouvre puis referme une connexion. Rend l'exception du client en cas d'échec, Nothing sinon.
		''' </summary>
		Public Function TestConnection() As Exception
			Try
				Using cnx As DbConnection = Me.CreateConnection(Me._ChaineConnexion)
					cnx.Open()
				End Using
				Return Nothing
			Catch ex As Exception
				Return ex
			End Try
		End Function
#End Region


#Region " Transactions "
		Public Function BeginTransaction() As Guid Implements IDatabaseTransaction.BeginTransaction
			Return Me.BeginTransaction(IsolationLevel.ReadCommitted)
		End Function

		''' <summary>
		''' Ouvre la transaction du worker, ou, si elle est déjà ouverte, rend un nouvel
		''' identifiant rattaché à celle-ci (le niveau d'isolation est alors celui de la première).
		''' </summary>
		Public Function BeginTransaction(ByVal isolationLevel As IsolationLevel) As Guid
			SyncLock Me._Lock
				If (Me._Tx Is Nothing) Then
					Dim cnx As DbConnection = Me.CreateConnection(Me._ChaineConnexion)
					Try
						cnx.Open()
						Me._Tx = cnx.BeginTransaction(isolationLevel)
					Catch
						cnx.Dispose()
						Throw
					End Try
					Me._TxConnection = cnx
				End If

				Dim id As Guid = Guid.NewGuid()
				Me._TxIds.Add(id)
				Return id
			End SyncLock
		End Function

		''' <summary>
		''' Comme <see cref="BeginTransaction(IsolationLevel)"/> ; avec <paramref name="nouvelleTransaction"/>
		''' à True, la transaction doit être la première du worker : une transaction déjà ouverte
		''' lève InvalidOperationException au lieu d'être partagée.
		''' </summary>
		Public Function BeginTransaction(ByVal isolationLevel As IsolationLevel, ByVal nouvelleTransaction As Boolean) As Guid
			SyncLock Me._Lock
				If (nouvelleTransaction AndAlso Me._Tx IsNot Nothing) Then
					Throw New InvalidOperationException(String.Format(Globalization.CultureInfo.CurrentCulture, "Une transaction est déjà ouverte sur la base <{0}>.", Me._DatabaseName))
				End If
				Return Me.BeginTransaction(isolationLevel)
			End SyncLock
		End Function

		''' <summary>
		''' Valide la transaction quand l'identifiant est le dernier encore ouvert. Rend False si
		''' l'identifiant n'est plus ouvert (transaction déjà annulée).
		''' </summary>
		Public Function CommitTransaction(ByVal transactionId As Guid) As Boolean Implements IDatabaseTransaction.CommitTransaction
			SyncLock Me._Lock
				If (Not Me._TxIds.Remove(transactionId)) Then Return False

				If (Me._TxIds.Count = 0) Then
					Try
						Me._Tx.Commit()
					Finally
						Me.CloseTransaction()
					End Try
				End If
				Return True
			End SyncLock
		End Function

		''' <summary>
		''' Annule toute la transaction, y compris les niveaux imbriqués encore ouverts.
		''' Rend False si l'identifiant n'est pas ouvert.
		''' </summary>
		Public Function RollbackTransaction(ByVal transactionId As Guid) As Boolean Implements IDatabaseTransaction.RollbackTransaction
			SyncLock Me._Lock
				If (Not Me._TxIds.Contains(transactionId)) Then Return False

				Me.RollbackAndClose()
				Return True
			End SyncLock
		End Function

		Private Sub RollbackAndClose()
			Me._TxIds.Clear()
			Try
				Me._Tx.Rollback()
			Finally
				Me.CloseTransaction()
			End Try
		End Sub

		Private Sub CloseTransaction()
			If (Me._Tx IsNot Nothing) Then Me._Tx.Dispose()
			If (Me._TxConnection IsNot Nothing) Then Me._TxConnection.Dispose()
			Me._Tx = Nothing
			Me._TxConnection = Nothing
		End Sub
#End Region


#Region " Public API "
		Public Function ExecuteNonQuery(ByVal commandType As CommandType, ByVal commandText As String, ByVal ParamArray parameters As DbParameter()) As QueryResult
			Return Me.ExecuteNonQuery(Nothing, commandType, commandText, parameters)
		End Function

		''' <summary>
		''' <paramref name="handler"/> reçoit les événements de la commande (début, fin ou erreur).
		''' </summary>
		Public Function ExecuteNonQuery(ByVal handler As EventHandler(Of DataProcessingEventArgs), ByVal commandType As CommandType, ByVal commandText As String, ByVal ParamArray parameters As DbParameter()) As QueryResult
			Dim failure As Exception = Nothing
			Dim count As Integer = Me.WithHandler(handler, Function() Me.Execute(Of Integer)(commandType, commandText, parameters, Function(cmd) cmd.ExecuteNonQuery(), failure))

			If (failure IsNot Nothing) Then Return New QueryResult(False, -1, failure)
			Return New QueryResult(True, count, Nothing)
		End Function

		''' <summary>
		''' Commande avec son propre délai d'exécution (en secondes) au lieu de <see cref="CommandTimeout"/>.
		''' </summary>
		Public Function ExecuteNonQuery(ByVal commandType As CommandType, ByVal commandText As String, ByVal timeOut As Integer, ByVal ParamArray parameters As DbParameter()) As QueryResult
			Dim failure As Exception = Nothing
			Dim count As Integer = Me.Execute(Of Integer)(commandType, commandText, parameters, Function(cmd) cmd.ExecuteNonQuery(), failure, timeOut)
			If (failure IsNot Nothing) Then Return New QueryResult(False, -1, failure)
			Return New QueryResult(True, count, Nothing)
		End Function

		''' <summary>
		''' Commande exécutée sur sa propre connexion, hors de la transaction ouverte du worker (par
		''' exemple une maintenance que SQL Server refuse dans une transaction).
		''' </summary>
		Public Function ExecuteNonQueryNotTransactionnal(ByVal commandType As CommandType, ByVal commandText As String, ByVal timeOut As Integer, ByVal ParamArray parameters As DbParameter()) As QueryResult
			Dim failure As Exception = Nothing
			Dim count As Integer = Me.Execute(Of Integer)(commandType, commandText, parameters, Function(cmd) cmd.ExecuteNonQuery(), failure, timeOut, True)
			If (failure IsNot Nothing) Then Return New QueryResult(False, -1, failure)
			Return New QueryResult(True, count, Nothing)
		End Function

		''' <summary>
		''' Exécute les requêtes texte dans l'ordre, dans une transaction du worker (avec
		''' <paramref name="nouvelleTransaction"/> à True, elle doit être la première du worker), chacune
		''' avec son délai en secondes ; <paramref name="handler"/> reçoit les événements du worker pendant
		''' ce temps. Avec <paramref name="stopOnError"/>, la première requête en échec annule tout ;
		''' sinon les suivantes s'exécutent et ce qui a réussi est validé. Rend True si toutes ont réussi.
		''' </summary>
		Public Function ExecuteCommandsInTransaction(ByVal nouvelleTransaction As Boolean, ByVal timeOut As Integer, ByVal stopOnError As Boolean, ByVal handler As EventHandler(Of DataProcessingEventArgs), ByVal commands As IEnumerable(Of String)) As Boolean
			If (commands Is Nothing) Then Throw New ArgumentNullException("commands")
			Return Me.RunCommandsInTransaction(nouvelleTransaction, timeOut, stopOnError, handler, commands.Select(Function(sql) (CommandType.Text, sql, CType(Nothing, DbParameter()))))
		End Function

		''' <summary>
		''' Comme la forme texte, pour des commandes préparées avec leurs paramètres : leur texte, leur
		''' type et leurs paramètres passent par la connexion de la transaction du worker.
		''' </summary>
		Public Function ExecuteCommandsInTransaction(ByVal nouvelleTransaction As Boolean, ByVal timeOut As Integer, ByVal stopOnError As Boolean, ByVal handler As EventHandler(Of DataProcessingEventArgs), ByVal commands As IEnumerable(Of DbCommand)) As Boolean
			If (commands Is Nothing) Then Throw New ArgumentNullException("commands")
			Return Me.RunCommandsInTransaction(nouvelleTransaction, timeOut, stopOnError, handler,
											   commands.Select(Function(cmd)
																   ' Un paramètre n'appartient qu'à une commande : il est détaché de celle de l'appelant.
																   Dim prms As DbParameter() = cmd.Parameters.Cast(Of DbParameter).ToArray()
																   cmd.Parameters.Clear()
																   Return (cmd.CommandType, cmd.CommandText, prms)
															   End Function))
		End Function

		Private Function RunCommandsInTransaction(ByVal nouvelleTransaction As Boolean, ByVal timeOut As Integer, ByVal stopOnError As Boolean, ByVal handler As EventHandler(Of DataProcessingEventArgs),
												  ByVal commands As IEnumerable(Of (Type As CommandType, Text As String, Parameters As DbParameter()))) As Boolean
			Dim txId As Guid
			Try
				txId = Me.BeginTransaction(IsolationLevel.ReadCommitted, nouvelleTransaction)
			Catch ex As Exception When TypeOf ex Is DbException OrElse TypeOf ex Is TypeInitializationException
				' Serveur injoignable, ou client du moteur inutilisable (SqlClient sans sa bibliothèque native sous Mono).
				Me.OnExecQueryError(New ExecQueryErrorEventArgs(Guid.NewGuid(), "BEGIN TRANSACTION", ex))
				Return False
			End Try

			Dim success As Boolean = True
			If (handler IsNot Nothing) Then AddHandler Me.DataProcessingEventOccured, handler
			Try
				For Each c In commands
					Dim failure As Exception = Nothing
					Me.Execute(Of Integer)(c.Type, c.Text, c.Parameters, Function(cmd) cmd.ExecuteNonQuery(), failure, timeOut)
					If (failure IsNot Nothing) Then
						success = False
						If (stopOnError) Then Exit For
					End If
				Next
			Finally
				If (handler IsNot Nothing) Then RemoveHandler Me.DataProcessingEventOccured, handler
			End Try

			If (success OrElse Not stopOnError) Then Return Me.CommitTransaction(txId) AndAlso success
			Me.RollbackTransaction(txId)
			Return False
		End Function

		''' <summary>
		''' Lit le résultat ligne à ligne : <paramref name="onRead"/> reçoit le lecteur placé sur chaque
		''' ligne et rend False pour arrêter la lecture en échec. Le résultat compte les lignes lues
		''' (QueryResult.NbRecords).
		''' </summary>
		Public Function ExecuteReader(ByVal commandType As CommandType, ByVal commandText As String, ByVal timeOut As Integer, ByVal onRead As Func(Of DbDataReader, Boolean), ByVal ParamArray parameters As DbParameter()) As QueryResult
			If (onRead Is Nothing) Then Throw New ArgumentNullException("onRead")
			Dim failure As Exception = Nothing
			Dim stopped As Boolean = False
			Dim count As Integer = Me.Execute(Of Integer)(commandType, commandText, parameters,
														  Function(cmd)
															  Dim n As Integer = 0
															  Using reader As DbDataReader = cmd.ExecuteReader()
																  While reader.Read()
																	  n += 1
																	  If (Not onRead(reader)) Then
																		  stopped = True
																		  Exit While
																	  End If
																  End While
															  End Using
															  Return n
														  End Function, failure, timeOut)
			If (failure IsNot Nothing) Then Return New QueryResult(False, -1, failure)
			Return New QueryResult(Not stopped, count, Nothing)
		End Function

		''' <summary>
		''' Première colonne de la première ligne, DBNull.Value si elle est NULL, Nothing s'il n'y a
		''' pas de ligne ou si la commande échoue.
		''' </summary>
		Public Function ExecuteScalar(ByVal commandType As CommandType, ByVal commandText As String, ByVal ParamArray parameters As DbParameter()) As Object
			Return Me.ExecuteScalar(Nothing, commandType, commandText, parameters)
		End Function

		''' <summary>
		''' <paramref name="handler"/> reçoit les événements de la commande (début, fin ou erreur).
		''' </summary>
		Public Function ExecuteScalar(ByVal handler As EventHandler(Of DataProcessingEventArgs), ByVal commandType As CommandType, ByVal commandText As String, ByVal ParamArray parameters As DbParameter()) As Object
			Dim failure As Exception = Nothing
			Return Me.WithHandler(handler, Function() Me.Execute(Of Object)(commandType, commandText, parameters, Function(cmd) cmd.ExecuteScalar(), failure))
		End Function

		''' <summary>
		''' Requête texte sans paramètre.
		''' </summary>
		Public Function GetDataTable(ByVal commandText As String) As DataTable
			Return Me.GetDataTable(Nothing, CommandType.Text, commandText)
		End Function

		''' <summary>
		''' Le premier jeu de résultats, Nothing si la commande échoue. Le handler reçoit le début et
		''' la fin du chargement (BeginLoadData / EndLoadData) du bloc lu.
		''' </summary>
		Public Function GetDataTable(ByVal commandType As CommandType, ByVal commandText As String, ByVal ParamArray parameters As DbParameter()) As DataTable
			Return Me.GetDataTable(Nothing, commandType, commandText, parameters)
		End Function

		Public Function GetDataTable(ByVal handler As EventHandler(Of DataProcessingEventArgs), ByVal commandType As CommandType, ByVal commandText As String, ByVal ParamArray parameters As DbParameter()) As DataTable
			Dim failure As Exception = Nothing
			Dim table As DataTable = Me.Execute(Of DataTable)(commandType, commandText, parameters,
																 Function(cmd)
																	 Dim dt As New DataTable()
																	 dt.Locale = Globalization.CultureInfo.InvariantCulture
																	 Using adapter As DbDataAdapter = Me.CreateDataAdapter()
																		 adapter.SelectCommand = cmd
																		 adapter.Fill(dt)
																	 End Using
																	 Return dt
																 End Function, failure)
			If (table Is Nothing) Then Return Nothing

			Me.NotifyLoaded(handler, table.Rows.Count)
			Return table
		End Function

		''' <summary>
		''' La première ligne du premier jeu de résultats, Nothing s'il n'y en a pas ou si la
		''' commande échoue.
		''' </summary>
		Public Function GetDataRow(ByVal commandType As CommandType, ByVal commandText As String, ByVal ParamArray parameters As DbParameter()) As DataRow
			Return Me.GetDataRow(Nothing, commandType, commandText, parameters)
		End Function

		Public Function GetDataRow(ByVal handler As EventHandler(Of DataProcessingEventArgs), ByVal commandType As CommandType, ByVal commandText As String, ByVal ParamArray parameters As DbParameter()) As DataRow
			Dim table As DataTable = Me.GetDataTable(handler, commandType, commandText, parameters)
			If (table Is Nothing OrElse table.Rows.Count = 0) Then Return Nothing
			Return table.Rows(0)
		End Function
#End Region


#Region " Execution "
		''' <summary>
		''' Exécute une commande : événements de début, de fin ou d'erreur, journal DataAccessSpy,
		''' connexion de la transaction en cours ou connexion propre à la commande.
		''' </summary>
		Private Function Execute(Of T)(ByVal commandType As CommandType, ByVal commandText As String, ByVal parameters As DbParameter(),
									   ByVal action As Func(Of DbCommand, T), ByRef failure As Exception,
									   Optional ByVal timeOut As Integer = -1, Optional ByVal horsTransaction As Boolean = False) As T
			If (String.IsNullOrWhiteSpace(commandText)) Then
				Throw New ArgumentNullException("commandText")
			End If

			Dim queryId As Guid = Guid.NewGuid()
			Dim sw As Stopwatch = Stopwatch.StartNew()
			Threading.Interlocked.Increment(Me._ExecutingCount)
			Try
				Me.OnBeginExecQuery(New BeginExecQueryEventArgs(queryId, commandType, commandText))

				Dim result As T
				Try
					result = Me.RunCommand(commandType, commandText, parameters, action, timeOut, horsTransaction)
				Catch ex As DbException
					failure = ex
				Catch ex As InvalidOperationException
					failure = ex
				Catch ex As ArgumentException
					failure = ex
				End Try

				If (failure IsNot Nothing) Then
					Me.OnExecQueryError(New ExecQueryErrorEventArgs(queryId, commandText, failure))
					GallaTor.UI.Core.UserMessage.MessageException(failure)
					Return Nothing
				End If

				Me.OnEndExecQuery(New EndExecQueryEventArgs(queryId, sw.Elapsed))
				Return result
			Finally
				Threading.Interlocked.Decrement(Me._ExecutingCount)
			End Try
		End Function

		Private Function RunCommand(Of T)(ByVal commandType As CommandType, ByVal commandText As String, ByVal parameters As DbParameter(), ByVal action As Func(Of DbCommand, T),
										  ByVal timeOut As Integer, ByVal horsTransaction As Boolean) As T
			SyncLock Me._Lock
				Dim ownConnection As DbConnection = Nothing
				Dim cnx As DbConnection = If(horsTransaction, Nothing, Me._TxConnection)
				If (cnx Is Nothing) Then
					ownConnection = Me.CreateConnection(Me._ChaineConnexion)
					cnx = ownConnection
				End If

				Try
					Using cmd As DbCommand = cnx.CreateCommand()
						cmd.CommandType = commandType
						cmd.CommandText = commandText
						cmd.CommandTimeout = If(timeOut >= 0, timeOut, Me._CommandTimeout)
						If (ownConnection Is Nothing) Then cmd.Transaction = Me._Tx
						If (parameters IsNot Nothing) Then
							For Each prm As DbParameter In parameters
								If (prm IsNot Nothing) Then cmd.Parameters.Add(prm)
							Next
						End If

						If (DataAccessSpy.SpyActive) Then DataAccessSpy.LogCommand(Me._DatabaseName, cmd)

						Try
							If (ownConnection IsNot Nothing) Then ownConnection.Open()
							Return action(cmd)
						Finally
							' Les paramètres sont rendus libres pour que l'appelant puisse les réutiliser.
							cmd.Parameters.Clear()
						End Try
					End Using
				Finally
					If (ownConnection IsNot Nothing) Then ownConnection.Dispose()
				End Try
			End SyncLock
		End Function

		''' <summary>
		''' Exécute <paramref name="run"/> avec <paramref name="handler"/> relié aux événements de requête
		''' du worker (une seule fois s'il l'est déjà, par une collection).
		''' </summary>
		Private Function WithHandler(Of T)(ByVal handler As EventHandler(Of DataProcessingEventArgs), ByVal run As Func(Of T)) As T
			DataProcessingEventsConnector.Connect(Me, handler)
			Try
				Return run()
			Finally
				DataProcessingEventsConnector.Disconnect(Me, handler)
			End Try
		End Function

		Private Sub NotifyLoaded(ByVal handler As EventHandler(Of DataProcessingEventArgs), ByVal rowCount As Integer)
			Dim blockId As Guid = Guid.NewGuid()
			Threading.Interlocked.Increment(Me._LoadingCount)
			Try
				Dim beginArgs As New BeginLoadDataEventArgs(rowCount, blockId)
				Me.OnBeginLoadData(beginArgs)
				If (handler IsNot Nothing) Then handler(Me, New DataProcessingEventArgs(DataProcessingEventType.BeginLoadData, beginArgs))

				Dim loadingArgs As New DataLoadingEventArgs(rowCount, rowCount, blockId)
				Me.OnDataLoading(loadingArgs)
				If (handler IsNot Nothing) Then handler(Me, New DataProcessingEventArgs(DataProcessingEventType.DataLoading, loadingArgs))
			Finally
				Threading.Interlocked.Decrement(Me._LoadingCount)
			End Try

			Dim endArgs As New EndLoadDataEventArgs(blockId)
			Me.OnEndLoadData(endArgs)
			If (handler IsNot Nothing) Then handler(Me, New DataProcessingEventArgs(DataProcessingEventType.EndLoadData, endArgs))
		End Sub
#End Region


#Region " Event raising "
		Protected Overridable Sub OnDataProcessingEventOccured(ByVal e As DataProcessingEventArgs)
			RaiseEvent DataProcessingEventOccured(Me, e)
		End Sub

		Protected Overridable Sub OnBeginExecQuery(ByVal e As BeginExecQueryEventArgs)
			RaiseEvent BeginExecQuery(Me, e)
			Me.OnDataProcessingEventOccured(New DataProcessingEventArgs(DataProcessingEventType.BeginExecQuery, e))
		End Sub

		Protected Overridable Sub OnEndExecQuery(ByVal e As EndExecQueryEventArgs)
			RaiseEvent EndExecQuery(Me, e)
			Me.OnDataProcessingEventOccured(New DataProcessingEventArgs(DataProcessingEventType.EndExecQuery, e))
		End Sub

		Protected Overridable Sub OnExecQueryError(ByVal e As ExecQueryErrorEventArgs)
			RaiseEvent ExecQueryError(Me, e)
			Me.OnDataProcessingEventOccured(New DataProcessingEventArgs(DataProcessingEventType.ExecQueryError, e))
		End Sub

		Protected Overridable Sub OnBeginLoadData(ByVal e As BeginLoadDataEventArgs)
			RaiseEvent BeginLoadData(Me, e)
			Me.OnDataProcessingEventOccured(New DataProcessingEventArgs(DataProcessingEventType.BeginLoadData, e))
		End Sub

		Protected Overridable Sub OnDataLoading(ByVal e As DataLoadingEventArgs)
			RaiseEvent DataLoading(Me, e)
			Me.OnDataProcessingEventOccured(New DataProcessingEventArgs(DataProcessingEventType.DataLoading, e))
		End Sub

		Protected Overridable Sub OnEndLoadData(ByVal e As EndLoadDataEventArgs)
			RaiseEvent EndLoadData(Me, e)
			Me.OnDataProcessingEventOccured(New DataProcessingEventArgs(DataProcessingEventType.EndLoadData, e))
		End Sub
#End Region


#Region " IDisposable "
		''' <summary>
		''' Les workers sont partagés (NewInstance rend la même instance) : Dispose annule une
		''' transaction laissée ouverte et libère sa connexion, mais le worker reste utilisable.
		''' </summary>
		Public Sub Dispose() Implements IDisposable.Dispose
			Me.Dispose(True)
			GC.SuppressFinalize(Me)
		End Sub

		Protected Overridable Sub Dispose(ByVal disposing As Boolean)
			If (Not disposing) Then Return

			SyncLock Me._Lock
				If (Me._Tx IsNot Nothing) Then
					Me.RollbackAndClose()
				End If
			End SyncLock
		End Sub
#End Region

	End Class

End Namespace
