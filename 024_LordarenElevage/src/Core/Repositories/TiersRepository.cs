/*
 * Looks up the most recent TIERS row of the breeding database for a tiers, using a select-only
 * base repository. Each lookup sorts matching rows by activity start date, newest first, keeps one
 * row and turns the Dapper model into an entity with BuildEntity. The strong-id overload unpacks
 * number and type and hands them to the string overload.
 */
using GallaTor.Data.Repositories;
using GallaTor.Extensions;
using Lordaren.Core;
using Lordaren.Core.Data;
using Lordaren.Core.Entities;
using Lordaren.Core.Models;
using Lordaren.Core.StrongIds;
using System;
using System.Threading.Tasks;

namespace Lordaren.Elevage.Core.Repositories;

/// <summary>
/// Dépôt <see cref="Tiers"/>.
/// </summary>
public class TiersRepository : BaseSelectOnlyRepository<Tiers, TiersId, TiersModel, TiersModelKey>,
                               ITiersRepository
{
    #region Construction
    /// <inheritdoc cref="BaseRepository{TEntity, TModel, TModelKey, TStrongId}.BaseRepository(IRepositoryServicesAggregate, LordarenDatabases, string)"/>
    public TiersRepository(IRepositoryServicesAggregate services)
        : base(services, LordarenDatabases.Elevage, "dbo.TIERS")
    { }
    #endregion Construction

    #region Requêtage
    /// <inheritdoc cref="ITiersRepository.GetDernierByIdAsync(TiersId)"/>
    public async Task<Tiers> GetDernierByIdAsync(TiersId id)
    {
        // Rejects a null id before its Numero and TypeTiers are read.
        ArgumentNullException.ThrowIfNull(id, nameof(id));

        return await GetDernierByIdAsync(id.Numero, id.TypeTiers);
    }

    /// <inheritdoc cref="ITiersRepository.GetDernierByIdAsync(string, TypologieTiers)"/>
    public async Task<Tiers> GetDernierByIdAsync(string numTiers, TypologieTiers typeTiers)
    {
        // A number and type can match several rows over time; for rows starting in two periods,
        // the later one is returned.
        string query = $"""
                        SELECT TOP(1) * FROM {SqlTableName}
                        WHERE ((NumeroTiers = @numTiers) AND (TypeTiers = @typeTiers))
                        ORDER BY DtDebActivite DESC;
                        """;

        // The anonymous object's property names bind @numTiers and @typeTiers; with no matching
        // row, Dapper yields a null model.
        TiersModel model = await DB.QueryFirstOrDefaultAsync<TiersModel>(query.Flatten(), new { numTiers, typeTiers });
        return BuildEntity(model);
    }

    /// <inheritdoc cref="ITiersRepository.GetDernierByCodeBellemexAsync(string)"/>
    public async Task<Tiers> GetDernierByCodeBellemexAsync(string codeBellemex)
    {
        // The parameter is named codeBellemex but compared with the CodeOctave column; the latest
        // row by activity start date wins, as in the lookup by number.
        string query = $"""
                        SELECT TOP(1) * FROM {SqlTableName}
                            WHERE CodeOctave = @codeBellemex
                            ORDER BY DtDebActivite DESC;
                        """;

        // With no matching CodeOctave, the model passed to BuildEntity is null.
        TiersModel model = await DB.QueryFirstOrDefaultAsync<TiersModel>(query.Flatten(), new { codeBellemex });
        return BuildEntity(model);
    }
    #endregion Requêtage
}
