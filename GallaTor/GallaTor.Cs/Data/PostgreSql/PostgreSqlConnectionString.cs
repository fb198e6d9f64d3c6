/*
 * Turns PostgreSQL settings into an Npgsql connection string, which the base class receives along
 * with the database name.
 */
using Npgsql;

namespace GallaTor.Data.PostgreSql;

/// <summary>Chaîne de connexion PostgreSQL (le port 0 laisse celui par défaut).</summary>
public sealed class PostgreSqlConnectionString : DBConnectionString
{
	public PostgreSqlConnectionString(PostgreSqlDBSettings settings) : base(Build(settings), settings.Database)
	{
	}

	private static string Build(PostgreSqlDBSettings settings)
	{
		var builder = new NpgsqlConnectionStringBuilder { Host = settings.DataSource, Database = settings.Database, Username = settings.Uid, Password = settings.Pwd };
		// A port of zero or below, such as -1, leaves the builder's port unset instead of failing.
		if (settings.Port > 0) builder.Port = settings.Port;
		return builder.ConnectionString;
	}
}
