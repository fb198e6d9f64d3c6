using GallaTor.Data;
using Microsoft.Extensions.DependencyInjection;
using Lordaren.Core.Data;
using GallaTor.Data.SqlServer;

namespace Lordaren.Belterex.Data;

/// <summary>
/// Runs the base Dapper database check against the BelterexCpb database, using
/// BelterexCpbDapperDataWorker.
/// </summary>
public class BelterexCpbDapperDataChecker : BaseDapperDBChecker<BelterexCpbDapperDataWorker>
{
    public BelterexCpbDapperDataChecker(IServiceProvider serviceProvider) : base(serviceProvider, LordarenDatabases.BelterexCpb)
    {
    }
}
