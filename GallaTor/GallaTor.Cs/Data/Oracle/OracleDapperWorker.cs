/*
 * Specialises the Dapper worker for Oracle through the managed Oracle client.
 */
using System.Data.Common;
using Oracle.ManagedDataAccess.Client;

namespace GallaTor.Data.Oracle;

/// <summary>Worker Dapper d'une base Oracle.</summary>
public abstract class OracleDapperWorker : DapperDBWorker
{
	protected OracleDapperWorker(OracleConnectionString cnx, IServiceProvider serviceProvider, string schema)
		: base(cnx.Value, cnx.DatabaseName, schema, serviceProvider)
	{
	}

	/// <summary>
	/// The base constructor calls this before the derived constructor body runs, so it must not
	/// depend on derived fields.
	/// </summary>
	protected override DbConnection CreateConnection(string connectionString) => new OracleConnection(connectionString);
}
