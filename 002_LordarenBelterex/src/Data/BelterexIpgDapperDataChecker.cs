using GallaTor.Data;
using Microsoft.Extensions.DependencyInjection;
using Lordaren.Core.Data;
using GallaTor.Data.SqlServer;

namespace Lordaren.Belterex.Data;

/// <summary>
/// Runs the base Dapper database check against the BelterexIpg database, using
/// BelterexIpgDapperDataWorker.
/// </summary>
public class BelterexIpgDapperDataChecker : BaseDapperDBChecker<BelterexIpgDapperDataWorker>
{
    public BelterexIpgDapperDataChecker(IServiceProvider serviceProvider) : base(serviceProvider, LordarenDatabases.BelterexIpg)
    {
    }
}
