using GallaTor.Data.PostgreSql;
using System.Diagnostics;

namespace Lordaren.ReloadProcess.Bellemex.Data;
[DebuggerStepThrough]
public sealed class BellemexProdDapperDataWorker : PostgreSqlDapperWorker
{
    /// <summary>
    /// Connection to the Bellemex PostgreSQL source with no setup after creation; the empty names
    /// mean no version or update-date property is looked up.
    /// </summary>
    public BellemexProdDapperDataWorker(PostgreSqlConnectionString cnx, IServiceProvider serviceProvider)
        : base(cnx, serviceProvider, string.Empty)
    {
    }

    protected override void FillCommandsAfterDbCreated()
    {
    }

    protected override string FindDatabaseVersionPropertyName()
    {
        return string.Empty;
    }

    protected override string FindDatabaseUpdateDatePropertyName()
    {
        return string.Empty;
    }
}
