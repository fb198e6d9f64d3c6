/*
 * Builds an ASE connection string from the settings and opens AseConnection instances with it. The
 * schema passed to the base class is empty.
 */
using System.Data.Common;
using System.Globalization;
using Sybase.Data.AseClient;

namespace GallaTor.Data.Sybase;

/// <summary>Worker Dapper d'une base Sybase (Adaptive Server Enterprise), par le client ADO.NET du serveur.</summary>
public abstract class SybaseDapperWorker : DapperDBWorker
{
	protected SybaseDapperWorker(SybaseDBSettings settings, IServiceProvider serviceProvider)
		: base(BuildConnectionString(settings), settings.Database, string.Empty, serviceProvider)
	{
	}

	protected override DbConnection CreateConnection(string connectionString) => new AseConnection(connectionString);

	private static string BuildConnectionString(SybaseDBSettings settings)
	{
		// A generic builder writes each key exactly as given. Numbers are formatted in invariant
		// culture so the digits never depend on the machine's locale. Numeric settings left unset
		// still appear, with the value 0.
		var builder = new DbConnectionStringBuilder
		{
			["Data Source"] = settings.DataSource,
			["Port"] = settings.Port.ToString(CultureInfo.InvariantCulture),
			["Database"] = settings.Database,
			["Uid"] = settings.Uid,
			["Pwd"] = settings.Pwd,
			["Charset"] = settings.Charset,
			["LoginTimeOut"] = settings.LoginTimeOut.ToString(CultureInfo.InvariantCulture),
			["CodePage"] = settings.CodePage.ToString(CultureInfo.InvariantCulture)
		};
		return builder.ConnectionString;
	}
}
