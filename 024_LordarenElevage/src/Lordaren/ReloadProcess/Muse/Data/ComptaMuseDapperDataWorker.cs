/*
 * Opens the Muse accounting Oracle connection and passes an empty string as the base's third
 * argument. It runs no commands after the database is created and names no version or update-date
 * property.
 */
using GallaTor.Data.Oracle;
using System.Diagnostics;

namespace Lordaren.ReloadProcess.Muse.Data;
[DebuggerStepThrough]
public sealed class ComptaMuseDapperDataWorker : OracleDapperWorker
{
    public ComptaMuseDapperDataWorker(OracleConnectionString cnx, IServiceProvider serviceProvider)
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
