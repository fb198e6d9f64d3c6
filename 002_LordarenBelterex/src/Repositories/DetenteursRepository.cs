using GallaTor.Domain.Repositories;
using GallaTor.Data.Repositories;
using Lordaren.Belterex.Entities;
using Lordaren.Belterex.Models;
using Lordaren.Belterex.StrongIds;
using Lordaren.Core.Data;

namespace Lordaren.Belterex.Repositories;

/// <summary>
/// Read-only repository over the belterex.DETENTEUR table in the BelterexIpg database, keyed by
/// country code and holder number.
/// </summary>
public class DetenteursRepository : BaseSelectOnlyRepository<Detenteur, PaysDetenteurId, DetenteurModel, PaysDetenteurModelKey>, IDetenteursRepository
{
    public DetenteursRepository(IRepositoryServicesAggregate services) : base(services, LordarenDatabases.BelterexIpg, "belterex.DETENTEUR")
    {
    }

    /// <summary>
    /// The caller supplies the parameter name without '@' and binds its value; only holders with
    /// country code 'FR' can ever match.
    /// </summary>
    public string BuildSqlById(string numDetenteurParamName)
    {
        var sql = $@"SELECT * FROM {SqlTableName}
                     WHERE PaysDetenteur='FR' AND NumDetenteur=@{numDetenteurParamName};";
        return sql;
    }
}
