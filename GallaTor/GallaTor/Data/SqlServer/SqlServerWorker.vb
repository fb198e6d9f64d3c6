Imports System.Data.Common
Imports Microsoft.Data.SqlClient

Namespace GallaTor.Data.SqlServer

	''' <summary>
	''' Worker SQL Server (Microsoft.Data.SqlClient). La version du schéma et sa date de mise à
	''' jour sont des propriétés étendues de la base, dont les noms viennent des classes dérivées.
	''' </summary>
	Public MustInherit Class SqlServerWorker
		Inherits DBWorker


#Region " Constructors "
		Protected Sub New(ByVal sCnxString As String, ByVal sDatabaseName As String, ByVal schema As String)
			MyBase.New(sCnxString, sDatabaseName, schema)
		End Sub
#End Region


#Region " Engine "
		Protected Overrides Function CreateConnection(ByVal connectionString As String) As DbConnection
			Return New SqlConnection(connectionString)
		End Function

		Protected Overrides Function CreateDataAdapter() As DbDataAdapter
			Return New SqlDataAdapter()
		End Function

		''' <summary>
		''' Le Data Source de la chaîne de connexion, sous la forme "hôte" ou "hôte,port".
		''' </summary>
		Public Overrides ReadOnly Property Serveur As String
			Get
				If (String.IsNullOrEmpty(Me.ChaineConnexion)) Then Return String.Empty
				Return New SqlConnectionStringBuilder(Me.ChaineConnexion).DataSource
			End Get
		End Property
#End Region


#Region " Database version "
		''' <summary>
		''' Lit la version dans la propriété étendue nommée par FindDatabaseVersionPropertyName, et
		''' la date de mise à jour dans celle nommée par FindDatabaseUpdateDatePropertyName. Rend
		''' Nothing si la base est injoignable ; une base sans propriété de version a la version 0.
		''' </summary>
		Public Overrides Function GetDatabaseVersion() As DBVersion
			Dim versionName As String = Me.FindDatabaseVersionPropertyName()
			If (String.IsNullOrEmpty(versionName)) Then
				Throw New NotSupportedException("La base '" & Me.DatabaseName & "' ne porte pas de numéro de version.")
			End If

			Dim table As DataTable = Me.GetDataTable(CommandType.Text,
													 "SELECT name, CAST(value AS nvarchar(4000)) AS value FROM sys.extended_properties WHERE class = 0 AND name IN (@VersionName, @DateName);",
													 New SqlParameter("@VersionName", SqlDbType.NVarChar, 128) With {.Value = versionName},
													 New SqlParameter("@DateName", SqlDbType.NVarChar, 128) With {.Value = FillParameter(Me.FindDatabaseUpdateDatePropertyName())})
			If (table Is Nothing) Then Return Nothing

			Dim version As Integer = 0
			Dim dateMaj As Nullable(Of DateTime) = Nothing
			For Each row As DataRow In table.Rows
				If (row("value") Is DBNull.Value) Then Continue For

				Dim text As String = CStr(row("value")).Trim()
				If (String.Equals(CStr(row("name")), versionName, StringComparison.OrdinalIgnoreCase)) Then
					version = Integer.Parse(text, Globalization.CultureInfo.InvariantCulture)
				Else
					Dim d As DateTime
					If (DateTime.TryParse(text, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, d) OrElse
						DateTime.TryParse(text, Globalization.CultureInfo.CurrentCulture, Globalization.DateTimeStyles.None, d)) Then
						dateMaj = d
					End If
				End If
			Next

			Return New DBVersion(version, dateMaj)
		End Function

		''' <summary>
		''' Commande (paramétrée, @Version et @DateMaj) qui écrit la version et la date de mise à
		''' jour dans les propriétés étendues de la base, en les créant au besoin.
		''' </summary>
		Friend Function BuildSetVersionCommand(ByVal version As Integer, ByVal dateMaj As DateTime) As KeyValuePair(Of String, SqlParameter())
			Dim sql As New Text.StringBuilder()
			Dim prms As New List(Of SqlParameter)

			prms.Add(New SqlParameter("@Version", SqlDbType.Int) With {.Value = version})
			prms.Add(New SqlParameter("@VersionName", SqlDbType.NVarChar, 128) With {.Value = Me.FindDatabaseVersionPropertyName()})
			sql.AppendLine("DECLARE @VersionText sql_variant = CAST(CAST(@Version AS nvarchar(20)) AS sql_variant);")
			sql.AppendLine("IF EXISTS (SELECT 1 FROM sys.extended_properties WHERE class = 0 AND name = @VersionName)")
			sql.AppendLine("  EXEC sys.sp_updateextendedproperty @name = @VersionName, @value = @VersionText;")
			sql.AppendLine("ELSE")
			sql.AppendLine("  EXEC sys.sp_addextendedproperty @name = @VersionName, @value = @VersionText;")

			Dim dateName As String = Me.FindDatabaseUpdateDatePropertyName()
			If (Not String.IsNullOrEmpty(dateName)) Then
				prms.Add(New SqlParameter("@DateName", SqlDbType.NVarChar, 128) With {.Value = dateName})
				prms.Add(New SqlParameter("@DateMaj", SqlDbType.DateTime) With {.Value = dateMaj})
				sql.AppendLine("DECLARE @DateText sql_variant = CAST(CONVERT(nvarchar(30), @DateMaj, 126) AS sql_variant);")
				sql.AppendLine("IF EXISTS (SELECT 1 FROM sys.extended_properties WHERE class = 0 AND name = @DateName)")
				sql.AppendLine("  EXEC sys.sp_updateextendedproperty @name = @DateName, @value = @DateText;")
				sql.AppendLine("ELSE")
				sql.AppendLine("  EXEC sys.sp_addextendedproperty @name = @DateName, @value = @DateText;")
			End If

			Return New KeyValuePair(Of String, SqlParameter())(sql.ToString(), prms.ToArray())
		End Function
#End Region


#Region " Shared - Dates "
		''' <summary>
		''' Date au format "yyyyMMdd HH:mm:ss", lu de la même façon par SQL Server quel que soit
		''' son réglage de langue (sans apostrophes : l'appelant les ajoute).
		''' </summary>
		Public Shared Function FormatSqlDate(ByVal value As DateTime) As String
			Return value.ToString("yyyyMMdd HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
		End Function

		Public Shared Function FormatSqlDate(ByVal year As Integer, ByVal month As Integer, ByVal day As Integer) As String
			Return FormatSqlDate(New DateTime(year, month, day))
		End Function
#End Region


#Region " Shared - Parameters "
		''' <summary>
		''' Valeur d'un paramètre SQL Server : Nothing devient DBNull.
		''' </summary>
		Public Shared Function FillParameter(ByVal valeur As String) As Object
			If (valeur Is Nothing) Then Return DBNull.Value
			Return valeur
		End Function

		Public Shared Function FillParameter(ByVal valeur As Boolean) As Object
			Return valeur
		End Function

		Public Shared Function FillParameter(ByVal valeur As Byte) As Object
			Return valeur
		End Function

		Public Shared Function FillParameter(ByVal valeur As Int16) As Object
			Return valeur
		End Function

		Public Shared Function FillParameter(ByVal valeur As Int32) As Object
			Return valeur
		End Function

		Public Shared Function FillParameter(ByVal valeur As Int64) As Object
			Return valeur
		End Function

		Public Shared Function FillParameter(ByVal valeur As Single) As Object
			Return valeur
		End Function

		Public Shared Function FillParameter(ByVal valeur As Double) As Object
			Return valeur
		End Function

		Public Shared Function FillParameter(ByVal valeur As Decimal) As Object
			Return valeur
		End Function

		''' <summary>
		''' SQL Server datetime ne peut pas porter Date.MinValue : une date non renseignée
		''' (MinValue) devient DBNull.
		''' </summary>
		Public Shared Function FillParameter(ByVal valeur As DateTime) As Object
			If (valeur = DateTime.MinValue) Then Return DBNull.Value
			Return valeur
		End Function

		Public Shared Function FillParameter(ByVal valeur As Guid) As Object
			Return valeur
		End Function

		Public Shared Function FillParameter(Of T As Structure)(ByVal valeur As Nullable(Of T)) As Object
			If (Not valeur.HasValue) Then Return DBNull.Value
			Return valeur.Value
		End Function

		Public Shared Function FillParameter(ByVal valeur As Nullable(Of DateTime)) As Object
			If (Not valeur.HasValue) Then Return DBNull.Value
			Return FillParameter(valeur.Value)
		End Function

#End Region

	End Class

End Namespace
