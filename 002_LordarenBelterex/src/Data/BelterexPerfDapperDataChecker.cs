using GallaTor.Data;
using Microsoft.Extensions.DependencyInjection;
using Lordaren.Core.Data;
using GallaTor.Data.SqlServer;

namespace Lordaren.Belterex.Data;

/// <summary>
/// Runs the base Dapper database check against the BelterexPerf database, using
/// BelterexPerfDapperDataWorker.
/// </summary>
public class BelterexPerfDapperDataChecker : BaseDapperDBChecker<BelterexPerfDapperDataWorker>
{
    public BelterexPerfDapperDataChecker(IServiceProvider serviceProvider) : base(serviceProvider, LordarenDatabases.BelterexPerf)
    {
    }
}
