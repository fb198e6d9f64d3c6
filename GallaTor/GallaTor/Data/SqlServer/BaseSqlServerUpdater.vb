Imports System.Data.Common
Imports System.Text
Imports Microsoft.Data.SqlClient

Namespace GallaTor.Data.SqlServer

	''' <summary>
	''' Étape de mise à jour d'une base SQL Server de VersionFrom à VersionTo. Les classes dérivées
	''' remplissent la file de commandes dans FillSqlCommands (Enqueue et ses variantes) ;
	''' UpdateDatabase exécute la file dans une transaction, puis ExecuteCodeBeforeCommit, puis
	''' écrit la nouvelle version dans la base, et valide (ou annule en mode test).
	''' Les noms d'objets passés aux Enqueue* viennent du code des étapes ; les valeurs sont
	''' passées en paramètres.
	''' </summary>
	Public MustInherit Class BaseSqlServerUpdater
		Implements IDatabaseUpdater

		''' <summary>
		''' Une commande de la file, avec ses paramètres éventuels.
		''' </summary>
		Private NotInheritable Class QueuedCommand
			Public ReadOnly Text As String
			Public ReadOnly Parameters As SqlParameter()

			Public Sub New(ByVal text As String, ByVal parameters As SqlParameter())
				Me.Text = text
				Me.Parameters = parameters
			End Sub
		End Class

		Private ReadOnly _Worker As SqlServerWorker
		Private ReadOnly _Checker As BaseDatabaseChecker
		Private ReadOnly _VersionFrom As Integer
		Private ReadOnly _VersionTo As Integer
		Private ReadOnly _Commands As New List(Of QueuedCommand)
		Private ReadOnly _Informations As New List(Of String)
		Private ReadOnly _NeighborDbRequirements As New Dictionary(Of String, DBVersion)(StringComparer.OrdinalIgnoreCase)
		Private _LastError As Exception


#Region " Constructors "
		Protected Sub New(ByVal worker As SqlServerWorker, ByVal checker As BaseDatabaseChecker, ByVal versionFrom As Integer, ByVal versionTo As Integer)
			If (worker Is Nothing) Then Throw New ArgumentNullException("worker")
			If (checker Is Nothing) Then Throw New ArgumentNullException("checker")
			If (versionFrom < 0) Then Throw New ArgumentOutOfRangeException("versionFrom")
			If (versionTo <= versionFrom) Then Throw New ArgumentOutOfRangeException("versionTo")

			Me._Worker = worker
			Me._Checker = checker
			Me._VersionFrom = versionFrom
			Me._VersionTo = versionTo
		End Sub
#End Region


#Region " Properties "
		Public ReadOnly Property VersionFrom As Integer Implements IDatabaseUpdater.VersionFrom
			Get
				Return Me._VersionFrom
			End Get
		End Property

		Public ReadOnly Property VersionTo As Integer Implements IDatabaseUpdater.VersionTo
			Get
				Return Me._VersionTo
			End Get
		End Property

		Public ReadOnly Property NeighborDbRequirements As IDictionary(Of String, DBVersion) Implements IDatabaseUpdater.NeighborDbRequirements
			Get
				Return Me._NeighborDbRequirements
			End Get
		End Property

		''' <summary>
		''' Première ligne de chaque commande mise en file par EnqueueWithInfo, dans l'ordre.
		''' </summary>
		Public ReadOnly Property Informations As IList(Of String)
			Get
				Return Me._Informations.AsReadOnly()
			End Get
		End Property

		''' <summary>
		''' L'erreur qui a fait échouer le dernier UpdateDatabase, sinon Nothing.
		''' </summary>
		Public ReadOnly Property LastError As Exception
			Get
				Return Me._LastError
			End Get
		End Property

		''' <summary>
		''' Délai d'exécution des commandes de l'étape, en secondes (négatif : celui du worker). Posé
		''' par l'upgrader qui joue l'étape.
		''' </summary>
		Friend Property CommandTimeout As Integer = -1

		Protected ReadOnly Property DatabaseWorker As SqlServerWorker
			Get
				Return Me._Worker
			End Get
		End Property

		Protected ReadOnly Property Checker As BaseDatabaseChecker
			Get
				Return Me._Checker
			End Get
		End Property
#End Region


#Region " Derived classes "
		''' <summary>
		''' Met en file les commandes de l'étape.
		''' </summary>
		Protected MustOverride Sub FillSqlCommands()

		''' <summary>
		''' Code exécuté dans la transaction après la file de commandes. False annule l'étape.
		''' </summary>
		Protected Overridable Function ExecuteCodeBeforeCommit() As Boolean
			Return True
		End Function

		''' <summary>
		''' L'étape demande que la base voisine dbUid soit au moins en version minVersion.
		''' </summary>
		Protected Sub AddNeighborDbRequirement(ByVal dbUid As String, ByVal minVersion As DBVersion)
			If (String.IsNullOrEmpty(dbUid)) Then Throw New ArgumentNullException("dbUid")
			If (minVersion Is Nothing) Then Throw New ArgumentNullException("minVersion")
			Me._NeighborDbRequirements(dbUid) = minVersion
		End Sub
#End Region


#Region " Run "
		''' <summary>
		''' Exécute l'étape. La base doit être en VersionFrom (sinon InvalidOperationException).
		''' Rend False à la première commande en échec (l'erreur est dans LastError) ; tout est alors
		''' annulé.
		''' </summary>
		Public Function UpdateDatabase(ByVal testOnly As Boolean) As Boolean Implements IDatabaseUpdater.UpdateDatabase
			Me._LastError = Nothing
			Me._Commands.Clear()
			Me._Informations.Clear()
			Me.FillSqlCommands()

			Dim current As DBVersion = Me._Checker.GetDatabaseVersion()
			If (current Is Nothing) Then
				Throw New InvalidOperationException("La version de la base '" & Me._Worker.DatabaseName & "' n'a pas pu être lue.")
			End If
			If (current.Value <> Me._VersionFrom) Then
				Throw New InvalidOperationException("La base '" & Me._Worker.DatabaseName & "' est en version " & current.ToString() &
													", cette mise à jour part de la version " & Me._VersionFrom.ToString(Globalization.CultureInfo.InvariantCulture) & ".")
			End If

			Dim transactionId As Guid = Me._Worker.BeginTransaction()
			Dim done As Boolean = False
			Try
				For Each cmd As QueuedCommand In Me._Commands
					If (Not Me.Run(cmd.Text, cmd.Parameters)) Then Return False
				Next

				If (Not Me.ExecuteCodeBeforeCommit()) Then Return False

				Dim setVersion As KeyValuePair(Of String, SqlParameter()) = Me._Worker.BuildSetVersionCommand(Me._VersionTo, DateTime.Now)
				If (Not Me.Run(setVersion.Key, setVersion.Value)) Then Return False

				done = True
				Return True
			Finally
				If (done AndAlso Not testOnly) Then
					Me._Worker.CommitTransaction(transactionId)
				Else
					Me._Worker.RollbackTransaction(transactionId)
				End If
			End Try
		End Function

		Private Function Run(ByVal text As String, ByVal parameters As SqlParameter()) As Boolean
			Dim result As QueryResult = Me._Worker.ExecuteNonQuery(CommandType.Text, text, Me.CommandTimeout, parameters)
			If (result.Success) Then Return True

			Me._LastError = result.Exception
			Return False
		End Function
#End Region


#Region " Queue "
		Protected Sub Enqueue(ByVal sql As String)
			If (String.IsNullOrWhiteSpace(sql)) Then Throw New ArgumentNullException("sql")
			Me._Commands.Add(New QueuedCommand(sql, Nothing))
		End Sub

		''' <summary>
		''' Comme Enqueue, et retient la première ligne de la commande dans Informations.
		''' </summary>
		Protected Sub EnqueueWithInfo(ByVal sql As String)
			Me.Enqueue(sql)

			Dim firstLine As String = sql.Trim().Split({ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)(0).Trim()
			Me._Informations.Add(firstLine)
		End Sub

		Private Sub EnqueueWithParameters(ByVal sql As String, ByVal ParamArray parameters As SqlParameter())
			Me._Commands.Add(New QueuedCommand(sql, parameters))
		End Sub

		Private Shared Function NameParameter(ByVal parameterName As String, ByVal value As String) As SqlParameter
			Return New SqlParameter(parameterName, SqlDbType.NVarChar, 776) With {.Value = value}
		End Function

		''' <summary>
		''' "schema.table" ou "table" -> "schema" ("dbo" par défaut).
		''' </summary>
		Private Shared Function SchemaOf(ByVal qualifiedName As String) As String
			Dim dot As Integer = qualifiedName.LastIndexOf("."c)
			If (dot < 0) Then Return "dbo"
			Return qualifiedName.Substring(0, dot)
		End Function

		Private Shared Function ObjectNameOf(ByVal qualifiedName As String) As String
			Return qualifiedName.Substring(qualifiedName.LastIndexOf("."c) + 1)
		End Function

		Private Shared Function FileGroupClause(ByVal fileGroup As String) As String
			If (String.IsNullOrEmpty(fileGroup)) Then Return String.Empty
			Return " ON [" & fileGroup & "]"
		End Function
#End Region


#Region " Queue - drop "
		Protected Sub EnqueueDropProcedure(ByVal procedureName As String, ByVal checkExists As Boolean)
			Me.EnqueueDropObject("PROCEDURE", "P", procedureName, checkExists)
		End Sub

		Protected Sub EnqueueDropView(ByVal viewName As String, Optional ByVal checkExists As Boolean = False)
			Me.EnqueueDropObject("VIEW", "V", viewName, checkExists)
		End Sub

		Protected Sub EnqueueDropTable(ByVal tableName As String, ByVal checkExists As Boolean)
			Me.EnqueueDropObject("TABLE", "U", tableName, checkExists)
		End Sub

		Protected Sub EnqueueDropTrigger(ByVal triggerName As String, ByVal checkExists As Boolean)
			Me.EnqueueDropObject("TRIGGER", "TR", triggerName, checkExists)
		End Sub

		Protected Sub EnqueueDropFunction(ByVal schema As String, ByVal functionName As String, ByVal checkExists As Boolean)
			Me.EnqueueDropObject("FUNCTION", Nothing, schema & "." & functionName, checkExists)
		End Sub

		Private Sub EnqueueDropObject(ByVal kind As String, ByVal typeCode As String, ByVal objectName As String, ByVal checkExists As Boolean)
			Dim drop As String = "DROP " & kind & " " & objectName & ";"
			If (Not checkExists) Then
				Me.Enqueue(drop)
			ElseIf (typeCode Is Nothing) Then
				Me.EnqueueWithParameters("IF OBJECT_ID(@Name) IS NOT NULL " & drop, NameParameter("@Name", objectName))
			Else
				Me.EnqueueWithParameters("IF OBJECT_ID(@Name, @Type) IS NOT NULL " & drop, NameParameter("@Name", objectName), NameParameter("@Type", typeCode))
			End If
		End Sub

		Protected Sub EnqueueDropIndex(ByVal tableName As String, ByVal indexName As String, ByVal checkExists As Boolean)
			Dim drop As String = "DROP INDEX " & indexName & " ON " & tableName & ";"
			If (Not checkExists) Then
				Me.Enqueue(drop)
			Else
				Me.EnqueueWithParameters("IF EXISTS (SELECT 1 FROM sys.indexes WHERE object_id = OBJECT_ID(@Table) AND name = @Name) " & drop,
										 NameParameter("@Table", tableName), NameParameter("@Name", indexName))
			End If
		End Sub

		Protected Sub EnqueueDropPrimaryKey(ByVal tableName As String, ByVal keyName As String, ByVal checkExists As Boolean)
			Me.EnqueueDropConstraint(tableName, keyName, checkExists)
		End Sub

		Protected Sub EnqueueDropForeignKey(ByVal tableName As String, ByVal keyName As String)
			Me.EnqueueDropConstraint(tableName, keyName, False)
		End Sub

		Private Sub EnqueueDropConstraint(ByVal tableName As String, ByVal constraintName As String, ByVal checkExists As Boolean)
			Dim drop As String = "ALTER TABLE " & tableName & " DROP CONSTRAINT " & constraintName & ";"
			If (Not checkExists) Then
				Me.Enqueue(drop)
			Else
				Me.EnqueueWithParameters("IF EXISTS (SELECT 1 FROM sys.objects WHERE parent_object_id = OBJECT_ID(@Table) AND name = @Name) " & drop,
										 NameParameter("@Table", tableName), NameParameter("@Name", constraintName))
			End If
		End Sub

		''' <summary>
		''' Supprime la colonne, après la contrainte DEFAULT qui la couvre éventuellement (sans quoi
		''' SQL Server refuse la suppression).
		''' </summary>
		Protected Sub EnqueueDropColumn(ByVal schema As String, ByVal tableName As String, ByVal columnName As String, Optional ByVal checkExists As Boolean = False)
			Dim table As String = schema & "." & tableName
			Dim sql As New StringBuilder()
			If (checkExists) Then sql.AppendLine("IF COL_LENGTH(@Table, @Column) IS NOT NULL")
			sql.AppendLine("BEGIN")
			sql.AppendLine("  DECLARE @Default sysname = (SELECT dc.name FROM sys.default_constraints dc JOIN sys.columns c ON c.object_id = dc.parent_object_id AND c.column_id = dc.parent_column_id WHERE dc.parent_object_id = OBJECT_ID(@Table) AND c.name = @Column);")
			sql.AppendLine("  IF @Default IS NOT NULL")
			sql.AppendLine("  BEGIN")
			sql.AppendLine("    DECLARE @Sql nvarchar(max) = N'ALTER TABLE " & table.Replace("'", "''") & " DROP CONSTRAINT ' + QUOTENAME(@Default) + N';';")
			sql.AppendLine("    EXEC sys.sp_executesql @Sql;")
			sql.AppendLine("  END")
			sql.AppendLine("  ALTER TABLE " & table & " DROP COLUMN " & columnName & ";")
			sql.AppendLine("END")
			Me.EnqueueWithParameters(sql.ToString(), NameParameter("@Table", table), NameParameter("@Column", columnName))
		End Sub
#End Region


#Region " Queue - create "
		''' <summary>
		''' Ajoute une colonne (NULL par défaut). defaultValue est une expression SQL (ex. "'N'", "0") posée en
		''' contrainte DF_table_colonne et appliquée aux lignes existantes.
		''' </summary>
		Protected Sub EnqueueCreateColumn(ByVal schema As String, ByVal tableName As String, ByVal columnName As String, ByVal sqlType As String, Optional ByVal allowNull As Boolean = True,
										  Optional ByVal isIdentity As Boolean = False, Optional ByVal defaultValue As String = Nothing)
			Dim sql As New StringBuilder()
			sql.Append("ALTER TABLE ").Append(schema).Append(".").Append(tableName).Append(" ADD ").Append(columnName).Append(" ").Append(sqlType)
			If (isIdentity) Then sql.Append(" IDENTITY(1,1)")
			sql.Append(If(allowNull, " NULL", " NOT NULL"))
			If (Not String.IsNullOrEmpty(defaultValue)) Then
				sql.Append(" CONSTRAINT DF_").Append(tableName).Append("_").Append(columnName).Append(" DEFAULT (").Append(defaultValue).Append(")")
				If (allowNull) Then sql.Append(" WITH VALUES")
			End If
			sql.Append(";")
			Me.Enqueue(sql.ToString())
		End Sub

		Protected Sub EnqueueCreateIndex(ByVal tableName As String, ByVal indexName As String, ByVal columns As String, Optional ByVal fileGroup As String = Nothing)
			Me.Enqueue("CREATE NONCLUSTERED INDEX " & indexName & " ON " & tableName & " (" & columns & ")" & FileGroupClause(fileGroup) & ";")
		End Sub

		Protected Sub EnqueueCreateUniqueIndex(ByVal tableName As String, ByVal indexName As String, ByVal columns As String, Optional ByVal fileGroup As String = Nothing)
			Me.Enqueue("CREATE UNIQUE NONCLUSTERED INDEX " & indexName & " ON " & tableName & " (" & columns & ")" & FileGroupClause(fileGroup) & ";")
		End Sub

		Protected Sub EnqueueCreateClusteredIndex(ByVal tableName As String, ByVal indexName As String, ByVal columns As String, Optional ByVal fileGroup As String = Nothing)
			Me.Enqueue("CREATE CLUSTERED INDEX " & indexName & " ON " & tableName & " (" & columns & ")" & FileGroupClause(fileGroup) & ";")
		End Sub

		Protected Sub EnqueueCreatePrimaryKey(ByVal tableName As String, ByVal keyName As String, ByVal columns As String, Optional ByVal fileGroup As String = Nothing)
			Me.Enqueue("ALTER TABLE " & tableName & " ADD CONSTRAINT " & keyName & " PRIMARY KEY CLUSTERED (" & columns & ")" & FileGroupClause(fileGroup) & ";")
		End Sub

		''' <summary>
		''' onDelete / onUpdate : NO ACTION, CASCADE, SET NULL ou SET DEFAULT.
		''' </summary>
		Protected Sub EnqueueCreateForeignKey(ByVal tableName As String, ByVal keyName As String, ByVal columns As String, ByVal referencedTable As String, ByVal referencedColumns As String,
											  Optional ByVal onDelete As String = "NO ACTION", Optional ByVal onUpdate As String = "NO ACTION")
			Me.Enqueue("ALTER TABLE " & tableName & " ADD CONSTRAINT " & keyName & " FOREIGN KEY (" & columns & ") REFERENCES " & referencedTable & " (" & referencedColumns & ")" &
					   " ON DELETE " & onDelete & " ON UPDATE " & onUpdate & ";")
		End Sub

		''' <summary>
		''' Les descriptions des appelants sont écrites pour un littéral SQL (apostrophes doublées) :
		''' elles sont remises en texte simple avant d'être passées en paramètre.
		''' </summary>
		Protected Sub EnqueueAddTableDescription(ByVal schema As String, ByVal tableName As String, ByVal description As String)
			Me.EnqueueWithParameters("EXEC sys.sp_addextendedproperty @name = N'MS_Description', @value = @Description, @level0type = N'SCHEMA', @level0name = @Schema, @level1type = N'TABLE', @level1name = @Table;",
									 New SqlParameter("@Description", SqlDbType.NVarChar, 4000) With {.Value = description.Replace("''", "'")},
									 NameParameter("@Schema", schema), NameParameter("@Table", tableName))
		End Sub

		Protected Sub EnqueueAddColumnDescription(ByVal schema As String, ByVal tableName As String, ByVal columnName As String, ByVal description As String)
			Me.EnqueueWithParameters("EXEC sys.sp_addextendedproperty @name = N'MS_Description', @value = @Description, @level0type = N'SCHEMA', @level0name = @Schema, @level1type = N'TABLE', @level1name = @Table, @level2type = N'COLUMN', @level2name = @Column;",
									 New SqlParameter("@Description", SqlDbType.NVarChar, 4000) With {.Value = description.Replace("''", "'")},
									 NameParameter("@Schema", schema), NameParameter("@Table", tableName), NameParameter("@Column", columnName))
		End Sub
#End Region


#Region " Queue - rename, copy, empty "
		''' <summary>
		''' qualifiedColumn : "schema.table.colonne" ; newName : le nouveau nom de la colonne seul.
		''' </summary>
		Protected Sub EnqueueRenameField(ByVal qualifiedColumn As String, ByVal newName As String)
			Me.EnqueueWithParameters("EXEC sys.sp_rename @objname = @Column, @newname = @NewName, @objtype = N'COLUMN';",
									 NameParameter("@Column", qualifiedColumn), NameParameter("@NewName", newName))
		End Sub

		''' <summary>
		''' newName : "nom" (même schéma) ou "schema.nom" (la table change de schéma, puis de nom si
		''' besoin).
		''' </summary>
		Protected Sub EnqueueRenameTable(ByVal tableName As String, ByVal newName As String)
			Dim currentName As String = tableName
			If (newName.Contains(".")) Then
				Dim newSchema As String = SchemaOf(newName)
				If (Not String.Equals(newSchema, SchemaOf(tableName), StringComparison.OrdinalIgnoreCase)) Then
					Me.Enqueue("ALTER SCHEMA " & newSchema & " TRANSFER " & tableName & ";")
					currentName = newSchema & "." & ObjectNameOf(tableName)
				End If
			End If

			If (Not String.Equals(ObjectNameOf(currentName), ObjectNameOf(newName), StringComparison.Ordinal)) Then
				Me.EnqueueWithParameters("EXEC sys.sp_rename @objname = @Table, @newname = @NewName;",
										 NameParameter("@Table", currentName), NameParameter("@NewName", ObjectNameOf(newName)))
			End If
		End Sub

		''' <summary>
		''' Copie toutes les lignes de sourceTable dans targetTable, colonne à colonne d'après les
		''' colonnes (non calculées) de la cible, identités comprises.
		''' </summary>
		Protected Sub EnqueueInsertInto(ByVal targetTable As String, ByVal sourceTable As String)
			Dim sql As New StringBuilder()
			sql.AppendLine("DECLARE @Cols nvarchar(max) = STUFF((SELECT N',' + QUOTENAME(name) FROM sys.columns WHERE object_id = OBJECT_ID(@Target) AND is_computed = 0 ORDER BY column_id FOR XML PATH(''), TYPE).value('.', 'nvarchar(max)'), 1, 1, N'');")
			sql.AppendLine("DECLARE @Sql nvarchar(max) = N'INSERT INTO " & targetTable.Replace("'", "''") & " (' + @Cols + N') SELECT ' + @Cols + N' FROM " & sourceTable.Replace("'", "''") & ";';")
			sql.AppendLine("IF OBJECTPROPERTY(OBJECT_ID(@Target), 'TableHasIdentity') = 1")
			sql.AppendLine("  SET @Sql = N'SET IDENTITY_INSERT " & targetTable.Replace("'", "''") & " ON; ' + @Sql + N' SET IDENTITY_INSERT " & targetTable.Replace("'", "''") & " OFF;';")
			sql.AppendLine("EXEC sys.sp_executesql @Sql;")
			Me.EnqueueWithParameters(sql.ToString(), NameParameter("@Target", targetTable))
		End Sub

		Protected Sub EnqueueTruncateTable(ByVal tableName As String)
			Me.Enqueue("TRUNCATE TABLE " & tableName & ";")
		End Sub
#End Region


#Region " Dates "
		''' <summary>
		''' Date au format "yyyyMMdd HH:mm:ss", lu de la même façon par SQL Server quel que soit
		''' son réglage de langue (sans apostrophes : l'appelant les ajoute).
		''' </summary>
		Protected Function FormatSqlDate(ByVal value As DateTime) As String
			Return SqlServerWorker.FormatSqlDate(value)
		End Function

		Protected Function FormatSqlDate(ByVal year As Integer, ByVal month As Integer, ByVal day As Integer) As String
			Return SqlServerWorker.FormatSqlDate(year, month, day)
		End Function

		Protected Function FormatSqlDate(ByVal year As Integer, ByVal month As Integer, ByVal day As Integer, ByVal hour As Integer, ByVal minute As Integer, ByVal second As Integer) As String
			Return Me.FormatSqlDate(New DateTime(year, month, day, hour, minute, second))
		End Function
#End Region

	End Class

End Namespace
