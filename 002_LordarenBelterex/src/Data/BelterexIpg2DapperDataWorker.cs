/*
 * Sets up the SQL Server Dapper worker used by BelterexIpg2DapperDataChecker. Both constructors
 * pass an empty string and the French_CI_AS collation to the base; the first uses a timeout of 30.
 */
using GallaTor.Data.SqlServer;
using System.Diagnostics;

namespace Lordaren.Belterex.Data;

[DebuggerStepThrough]
public sealed class BelterexIpg2DapperDataWorker: SqlServerDapperWorker
{
    public BelterexIpg2DapperDataWorker(SqlServerConnectionString cnx, IServiceProvider serviceProvider) : base(cnx, serviceProvider, 30, string.Empty, "French_CI_AS")
    {
    }
        
    public BelterexIpg2DapperDataWorker(SqlServerConnectionString cnx, IServiceProvider serviceProvider, int timeOut) : base(cnx, serviceProvider, timeOut, string.Empty, "French_CI_AS")
    {
    }

    /// <summary>
    /// Left empty, so no commands are added once the database is created.
    /// </summary>
    protected override void FillCommandsAfterDbCreated()
    {
    }

    protected override string FindDatabaseVersionPropertyName()
    {
        return "DB_VERSION";
    }

    /// <summary>
    /// DB_VERSION and DtMaj_Version are the property names shared by all four Belterex workers.
    /// </summary>
    protected override string FindDatabaseUpdateDatePropertyName()
    {
        return "DtMaj_Version";
    }
}
