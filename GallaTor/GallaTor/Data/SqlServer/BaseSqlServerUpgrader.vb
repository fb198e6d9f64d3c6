Imports System.Globalization

Namespace GallaTor.Data.SqlServer

	''' <summary>
	''' Mène une base SQL Server jusqu'à la version que demande son checker, une étape par version :
	''' LoadUpdater donne l'étape qui part de la version actuelle. Une étape qui demande aux bases
	''' voisines une version que le DBVersionDictionary ne leur donne pas, ou une version que
	''' LoadUpdater refuse (InvalidOperationException), arrête la mise à jour avant elle.
	''' Les événements relaient ceux du worker.
	''' </summary>
	Public MustInherit Class BaseSqlServerUpgrader(Of TWorker As SqlServerWorker, TUpdater As BaseSqlServerUpdater)
		Implements IDatabaseUpgrader

		''' <summary>
		''' Modules stockés vérifiables (sp_refreshsqlmodule refuse les modules liés au schéma).
		''' </summary>
		Private Const ModulesSql As String =
			"SELECT s.name + N'.' + o.name AS ModuleName FROM sys.sql_modules m" &
			" INNER JOIN sys.objects o ON o.object_id = m.object_id INNER JOIN sys.schemas s ON s.schema_id = o.schema_id" &
			" WHERE o.is_ms_shipped = 0 AND m.is_schema_bound = 0 ORDER BY ModuleName;"

		Private ReadOnly _DatabaseUniqueID As String
		Private ReadOnly _Worker As TWorker
		Private ReadOnly _Checker As BaseDatabaseChecker(Of TWorker)
		Private ReadOnly _CommandTimeout As Integer
		Private ReadOnly _DbVersions As DBVersionDictionary
		Private _CurrentVersion As DBVersion
		Private _CurrentVersionRead As Boolean
		Private _ModuleCheckOkText As String = String.Empty
		Private _ModuleCheckErrorText As String = String.Empty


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
		''' commandTimeout : délai d'exécution (en secondes) des commandes des étapes. dbDic : les versions
		''' des bases voisines, lues au moment où une étape en a besoin.
		''' </summary>
		Protected Sub New(ByVal dbUid As String, ByVal worker As TWorker, ByVal checker As BaseDatabaseChecker(Of TWorker), ByVal commandTimeout As Integer, ByVal dbDic As DBVersionDictionary)
			If (String.IsNullOrEmpty(dbUid)) Then Throw New ArgumentNullException("dbUid")
			If (worker Is Nothing) Then Throw New ArgumentNullException("worker")
			If (checker Is Nothing) Then Throw New ArgumentNullException("checker")
			If (dbDic Is Nothing) Then Throw New ArgumentNullException("dbDic")

			Me._DatabaseUniqueID = dbUid
			Me._Worker = worker
			Me._Checker = checker
			Me._CommandTimeout = commandTimeout
			Me._DbVersions = dbDic

			AddHandler worker.DataProcessingEventOccured, Sub(sender, e) RaiseEvent DataProcessingEventOccured(Me, e)
			AddHandler worker.BeginExecQuery, Sub(sender, e) RaiseEvent BeginExecQuery(Me, e)
			AddHandler worker.EndExecQuery, Sub(sender, e) RaiseEvent EndExecQuery(Me, e)
			AddHandler worker.ExecQueryError, Sub(sender, e) RaiseEvent ExecQueryError(Me, e)
			AddHandler worker.BeginLoadData, Sub(sender, e) RaiseEvent BeginLoadData(Me, e)
			AddHandler worker.DataLoading, Sub(sender, e) RaiseEvent DataLoading(Me, e)
			AddHandler worker.EndLoadData, Sub(sender, e) RaiseEvent EndLoadData(Me, e)
		End Sub
#End Region


#Region " Derived classes "
		Public MustOverride ReadOnly Property Libelle As String Implements IDatabaseUpgrader.Libelle

		''' <summary>
		''' L'étape qui part de databaseVersion ; InvalidOperationException pour une version sans étape.
		''' </summary>
		Protected MustOverride Function LoadUpdater(ByVal databaseVersion As DBVersion) As TUpdater

		''' <summary>
		''' Garde (True) ou écarte les modules que CheckModules vérifie. Par défaut, tous.
		''' </summary>
		Protected Overridable Function FilterSqlCheckCommands(ByVal elt As SqlCheckCommand) As Boolean
			Return True
		End Function
#End Region


#Region " State "
		Public ReadOnly Property DatabaseUniqueID As String Implements IDatabaseUpgrader.DatabaseUniqueID
			Get
				Return Me._DatabaseUniqueID
			End Get
		End Property

		''' <summary>
		''' Lue une fois dans la base, puis de nouveau après chaque UpdateDatabase.
		''' </summary>
		Public ReadOnly Property CurrentDatabaseVersion As DBVersion Implements IDatabaseUpgrader.CurrentDatabaseVersion
			Get
				If (Not Me._CurrentVersionRead) Then
					Me._CurrentVersion = Me._Checker.GetDatabaseVersion()
					Me._CurrentVersionRead = True
				End If
				Return Me._CurrentVersion
			End Get
		End Property

		Public ReadOnly Property LibelleCurrentDatabaseVersion As String Implements IDatabaseUpgrader.LibelleCurrentDatabaseVersion
			Get
				Dim version As DBVersion = Me.CurrentDatabaseVersion
				If (version Is Nothing) Then Return "Version illisible"
				If (Not version.DateMaj.HasValue) Then Return "Version " & version.ToString()
				Return String.Format(CultureInfo.CurrentCulture, "Version {0} du {1:dd/MM/yyyy HH:mm}", version, version.DateMaj.Value)
			End Get
		End Property

		Public ReadOnly Property LibelleCurrentLibraryVersion As String Implements IDatabaseUpgrader.LibelleCurrentLibraryVersion
			Get
				Return "Version " & Me._Checker.RequiredVersion.ToString(CultureInfo.InvariantCulture)
			End Get
		End Property

		Public ReadOnly Property NeedUpdate As Boolean Implements IDatabaseUpgrader.NeedUpdate
			Get
				Dim version As DBVersion = Me.CurrentDatabaseVersion
				Return (version IsNot Nothing) AndAlso (version.Value < Me._Checker.RequiredVersion)
			End Get
		End Property

		Public ReadOnly Property CanRunUpdate As Boolean Implements IDatabaseUpgrader.CanRunUpdate
			Get
				If (Not Me.NeedUpdate) Then Return False
				Dim updater As TUpdater = Me.FindUpdater(Me.CurrentDatabaseVersion, Nothing)
				Return (updater IsNot Nothing) AndAlso (Me.MissingRequirements(updater).Count = 0)
			End Get
		End Property

		Public ReadOnly Property Action As String Implements IDatabaseUpgrader.Action
			Get
				Dim version As DBVersion = Me.CurrentDatabaseVersion
				If (version Is Nothing) Then Return "Base injoignable : aucune mise à jour possible."
				If (version.Value > Me._Checker.RequiredVersion) Then Return "Base plus récente que le programme : aucune mise à jour."
				If (Not Me.NeedUpdate) Then Return "Base à jour."

				Dim refusal As String = Nothing
				Dim updater As TUpdater = Me.FindUpdater(version, refusal)
				If (updater Is Nothing) Then Return refusal

				Dim text As String = String.Format(CultureInfo.CurrentCulture, "Mise à jour de la version {0} vers la version {1}", version, Me._Checker.RequiredVersion)
				If (Me.MissingRequirements(updater).Count > 0) Then Return text & " : en attente d'une autre base."
				Return text & "."
			End Get
		End Property

		''' <summary>
		''' Les conditions que la prochaine étape pose aux autres bases et qui ne sont pas remplies.
		''' </summary>
		Public ReadOnly Property LibelleNeighborDbRequirements As String Implements IDatabaseUpgrader.LibelleNeighborDbRequirements
			Get
				If (Not Me.NeedUpdate) Then Return String.Empty
				Dim updater As TUpdater = Me.FindUpdater(Me.CurrentDatabaseVersion, Nothing)
				If (updater Is Nothing) Then Return String.Empty
				Return String.Join(Environment.NewLine, Me.MissingRequirements(updater))
			End Get
		End Property
#End Region


#Region " Update "
		''' <summary>
		''' Joue les étapes une à une (chacune dans sa transaction) jusqu'à la version demandée, ou jusqu'à
		''' une étape qui ne peut pas être jouée ; rend alors True si au moins une étape a été jouée.
		''' En mode test, seule la prochaine étape est jouée, puis annulée.
		''' </summary>
		Public Function UpdateDatabase(ByVal testOnly As Boolean) As Boolean Implements IDatabaseUpgrader.UpdateDatabase
			Dim version As DBVersion = Me.CurrentDatabaseVersion
			If (version Is Nothing) Then Return False

			Try
				Dim done As Integer = 0
				Do While (version.Value < Me._Checker.RequiredVersion)
					Dim updater As TUpdater = Me.FindUpdater(version, Nothing)
					If (updater Is Nothing OrElse Me.MissingRequirements(updater).Count > 0) Then Return (done > 0)

					updater.CommandTimeout = Me._CommandTimeout
					If (Not updater.UpdateDatabase(testOnly)) Then Return False
					If (testOnly) Then Return True

					done += 1
					version = New DBVersion(updater.VersionTo)
				Loop
				Return True
			Finally
				Me._CurrentVersionRead = False
			End Try
		End Function

		''' <summary>
		''' L'étape qui part de version, ou Nothing si LoadUpdater refuse cette version (refusal reçoit
		''' alors son message).
		''' </summary>
		Private Function FindUpdater(ByVal version As DBVersion, ByRef refusal As String) As TUpdater
			Try
				Return Me.LoadUpdater(version)
			Catch ex As InvalidOperationException
				refusal = ex.Message
				Return Nothing
			End Try
		End Function

		''' <summary>
		''' Les conditions de l'étape que le DBVersionDictionary ne remplit pas (base absente ou en
		''' version inférieure), une phrase par condition.
		''' </summary>
		Private Function MissingRequirements(ByVal updater As TUpdater) As List(Of String)
			Dim missing As New List(Of String)
			For Each requirement As KeyValuePair(Of String, DBVersion) In updater.NeighborDbRequirements
				Dim current As DBVersion = Nothing
				If (Me._DbVersions.TryGetValue(requirement.Key, current) AndAlso current IsNot Nothing AndAlso current.CompareTo(requirement.Value) >= 0) Then Continue For

				missing.Add(String.Format(CultureInfo.CurrentCulture, "La version {0} demande la base {1} en version {2} au moins (actuellement : {3}).",
										  updater.VersionTo, requirement.Key, requirement.Value, If(current Is Nothing, "inconnue", current.ToString())))
			Next
			Return missing
		End Function
#End Region


#Region " Module check "
		Public ReadOnly Property SupportsModuleCheck As Boolean Implements IDatabaseUpgrader.SupportsModuleCheck
			Get
				Return True
			End Get
		End Property

		Public ReadOnly Property ModuleCheckOkText As String Implements IDatabaseUpgrader.ModuleCheckOkText
			Get
				Return Me._ModuleCheckOkText
			End Get
		End Property

		Public ReadOnly Property ModuleCheckErrorText As String Implements IDatabaseUpgrader.ModuleCheckErrorText
			Get
				Return Me._ModuleCheckErrorText
			End Get
		End Property

		''' <summary>
		''' Recompile chaque module retenu par FilterSqlCheckCommands, sans rien garder des recompilations.
		''' </summary>
		Public Sub CheckModules() Implements IDatabaseUpgrader.CheckModules
			Me._ModuleCheckOkText = String.Empty
			Me._ModuleCheckErrorText = String.Empty

			Dim table As DataTable = Me._Worker.GetDataTable(CommandType.Text, ModulesSql)
			If (table Is Nothing) Then
				Me._ModuleCheckErrorText = "La liste des modules n'a pas pu être lue."
				Return
			End If

			Dim okCount As Integer = 0
			Dim errors As New List(Of String)
			For Each row As DataRow In table.Rows
				Dim check As New SqlCheckCommand(CStr(row("ModuleName")))
				If (Not Me.FilterSqlCheckCommands(check)) Then Continue For

				If (check.Execute(Me._Worker).Success) Then
					okCount += 1
				Else
					errors.Add(check.ModuleName)
				End If
			Next

			Me._ModuleCheckOkText = okCount.ToString(CultureInfo.CurrentCulture) & " module(s) correct(s)"
			If (errors.Count > 0) Then Me._ModuleCheckErrorText = errors.Count.ToString(CultureInfo.CurrentCulture) & " module(s) en erreur : " & String.Join(", ", errors)
		End Sub
#End Region


		Public ReadOnly Property IsExecutingQuery As Boolean Implements IDataQueryExecEvents.IsExecutingQuery
			Get
				Return Me._Worker.IsExecutingQuery
			End Get
		End Property

		Public ReadOnly Property IsDataLoading As Boolean Implements IDataLoading.IsDataLoading
			Get
				Return Me._Worker.IsDataLoading
			End Get
		End Property

	End Class

End Namespace
