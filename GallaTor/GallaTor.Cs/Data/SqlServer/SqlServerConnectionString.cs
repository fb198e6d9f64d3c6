/*
 * Builds a SQL Server connection string from the settings. It uses integrated security when no
 * user is set and a SQL login otherwise, and it accepts the server certificate without validating
 * it.
 */
using Microsoft.Data.SqlClient;

namespace GallaTor.Data.SqlServer;

/// <summary>Chaîne de connexion SQL Server ; sans utilisateur, la connexion se fait en sécurité intégrée.</summary>
public sealed class SqlServerConnectionString : DBConnectionString
{
	public SqlServerConnectionString(SqlServerDBSettings settings) : base(Build(settings), settings.Database)
	{
	}

	private static string Build(SqlServerDBSettings settings)
	{
		var builder = new SqlConnectionStringBuilder { DataSource = settings.DataSource, InitialCatalog = settings.Database, TrustServerCertificate = true };
		// An empty user counts as absent, like null, and any password in the settings is then
		// ignored.
		if (string.IsNullOrEmpty(settings.Uid))
		{
			builder.IntegratedSecurity = true;
		}
		else
		{
			builder.UserID = settings.Uid;
			builder.Password = settings.Pwd;
		}
		return builder.ConnectionString;
	}
}
