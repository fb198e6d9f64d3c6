using GallaTor.Data;
using Microsoft.Extensions.DependencyInjection;
using Lordaren.Core.Data;
using GallaTor.Data.SqlServer;

namespace Lordaren.Belterex.Data;

/// <summary>
/// Runs the base Dapper database check against the BelterexIpg2 database, using
/// BelterexIpg2DapperDataWorker.
/// </summary>
public class BelterexIpg2DapperDataChecker : BaseDapperDBChecker<BelterexIpg2DapperDataWorker>
{
    public BelterexIpg2DapperDataChecker(IServiceProvider serviceProvider) : base(serviceProvider, LordarenDatabases.BelterexIpg2)
    {
    }
}
