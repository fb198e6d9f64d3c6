using GallaTor.Domain.Repositories;
using GallaTor.Data.Repositories;
using Lordaren.Belterex.Entities;
using Lordaren.Belterex.Models;
using Lordaren.Belterex.StrongIds;
using Lordaren.Core.Data;

namespace Lordaren.Belterex.Repositories;

/// <summary>
/// Read-only repository over the belterex.CHS table in the BelterexIpg database, keyed by country
/// code and herd number.
/// </summary>
public class InfosCheptelRepository : BaseSelectOnlyRepository<InfoCheptel, PaysCheptelId, InfoCheptelModel, PaysCheptelModelKey>, IInfosCheptelRepository
{
    public InfosCheptelRepository(IRepositoryServicesAggregate services) : base(services, LordarenDatabases.BelterexIpg, "belterex.CHS")
    {
    }

    /// <summary>
    /// The caller supplies the parameter name without '@' and binds its value; only herds with
    /// CpCheptel 'FR' can ever match.
    /// </summary>
    public string BuildSqlById(string cheptelParamName)
    {
        var sql = $@"SELECT * FROM {SqlTableName}
                     WHERE CpCheptel='FR' AND Cheptel=@{cheptelParamName};";
        return sql;
    }
}
