using System.Data.Common;

namespace GallaTor.Data.Oracle;

/// <summary>Chaîne de connexion Oracle : la source (alias TNS ou hôte:port/service) et l'utilisateur, qui est le schéma.</summary>
public sealed class OracleConnectionString : DBConnectionString
{
	public OracleConnectionString(OracleDBSettings settings) : base(Build(settings), settings.Database)
	{
	}

	private static string Build(OracleDBSettings settings)
	{
		var builder = new DbConnectionStringBuilder { ["Data Source"] = settings.DataSource, ["User Id"] = settings.Uid, ["Password"] = settings.Pwd };
		return builder.ConnectionString;
	}
}
