using System.Data.Common;
using System.Globalization;
using Dapper;
using Microsoft.Data.SqlClient;

namespace GallaTor.Data.SqlServer;

/// <summary>Worker Dapper d'une base SQL Server.</summary>
public abstract class SqlServerDapperWorker : DapperDBWorker
{
	protected SqlServerDapperWorker(SqlServerConnectionString cnx, IServiceProvider serviceProvider, int timeOut, string schema, string collation)
		: base(cnx.Value, cnx.DatabaseName, schema, serviceProvider)
	{
		CommandTimeout = timeOut;
		Collation = collation;
	}

	/// <summary>Collation des textes de la base.</summary>
	public string Collation { get; }

	protected override DbConnection CreateConnection(string connectionString) => new SqlConnection(connectionString);

	/// <summary>
	/// Lit la version et la date de mise à jour dans les propriétés étendues de la base nommées par
	/// FindDatabaseVersionPropertyName et FindDatabaseUpdateDatePropertyName ; une base sans propriété de version a la
	/// version 0.
	/// </summary>
	public override DBVersion GetDatabaseVersion()
	{
		string versionName = FindDatabaseVersionPropertyName();
		return ReadVersion(new CommandDefinition("SELECT name, CAST(value AS nvarchar(4000)) AS value FROM sys.extended_properties WHERE class = 0 AND name IN (@VersionName, @DateName);",
												 new { VersionName = versionName, DateName = FindDatabaseUpdateDatePropertyName() }), versionName);
	}

	private DBVersion ReadVersion(CommandDefinition command, string versionName)
	{
		int version = 0;
		DateTime? dateMaj = null;
		using var reader = ExecuteReader(command);
		while (reader.Read())
		{
			if (reader.IsDBNull(1)) continue;

			string text = reader.GetString(1).Trim();
			if (string.Equals(reader.GetString(0), versionName, StringComparison.OrdinalIgnoreCase))
			{
				version = int.Parse(text, CultureInfo.InvariantCulture);
			}
			else if (DateTime.TryParse(text, CultureInfo.InvariantCulture, DateTimeStyles.None, out DateTime d))
			{
				dateMaj = d;
			}
		}
		return new DBVersion(version, dateMaj);
	}
}
