/*
 * Ties the Dapper worker to PostgreSQL. The constructor passes the connection string's value and
 * database name to the base class, and the worker opens its connections as Npgsql connections.
 */
using System.Data.Common;
using Npgsql;

namespace GallaTor.Data.PostgreSql;

/// <summary>Worker Dapper d'une base PostgreSQL.</summary>
public abstract class PostgreSqlDapperWorker : DapperDBWorker
{
	protected PostgreSqlDapperWorker(PostgreSqlConnectionString cnx, IServiceProvider serviceProvider, string schema)
		: base(cnx.Value, cnx.DatabaseName, schema, serviceProvider)
	{
	}

	protected override DbConnection CreateConnection(string connectionString) => new NpgsqlConnection(connectionString);
}
