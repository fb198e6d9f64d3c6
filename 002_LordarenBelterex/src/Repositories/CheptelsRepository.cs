/*
 * Reads cheptel rows from the BelterexIpg database as Dapper dynamic rows and enriches each one
 * with its mail address, detenteur and cheptel info. It then turns the rows into Cheptel entities
 * through the base repository's BuildEntity and BuildEntities. The active-cheptel queries filter a
 * view of active breeders by a department prefix on the cheptel number and by a production LIKE
 * pattern. They then join back to the latest-detenteur view on NumeroTiers. Enrichment runs one
 * extra multi-result query per row, so its cost grows with the number of rows. The ID-only variant
 * skips enrichment and builds TiersCheptelId values from four columns.
 */
using GallaTor.Data.Repositories;
using GallaTor.Domain.Repositories;
using GallaTor.Extensions;
using GallaTor.Objets.References;
using Lordaren.Belterex.Entities;
using Lordaren.Belterex.Models;
using Lordaren.Belterex.StrongIds;
using Lordaren.Core;
using Lordaren.Core.Data;
using Lordaren.Core.Models;
using Lordaren.Core.StrongIds;
using Dapper;
using Microsoft.Extensions.DependencyInjection;
using System.Dynamic;

namespace Lordaren.Belterex.Repositories;

public class CheptelsRepository(IRepositoryServicesAggregate services)
    : RootReadOnlyRepository<Cheptel, TiersCheptelId, TiersCheptelModel, TiersModelKey>(services, LordarenDatabases.BelterexIpg,
                                                                             false, "belterex.V_CheptelAsTiers_DernierDet"), ICheptelsRepository
{
    public async Task<IReadOnlyCollection<Cheptel>> GetAllAsync(CancellationToken cancellationToken)
    {
        // No WHERE clause, so every row of the table is loaded and then enriched one by one.
        string sql = $"SELECT * FROM {SqlTableName};";

        var cheptels = await DB.QueryAsync(sql.Flatten(),
                                           cancellationToken: cancellationToken);

        await CompleteCheptelsCollectionAsync(cheptels, cancellationToken);

        return BuildEntities(cheptels).AsReadOnly();
    }

    public async Task<Cheptel> GetByIdAsync(TiersCheptelId id, CancellationToken cancellationToken)
    {
        string sql = $"SELECT * FROM {SqlTableName}\n" +
                     "WHERE NumeroTiers = @Numero;";

        // A missing row yields null, which CompleteCheptelAsync ignores before BuildEntity
        // receives it. Two rows sharing one NumeroTiers make Dapper throw.
        dynamic? cheptel = await DB.QuerySingleOrDefaultAsync(sql.Flatten(),
                                                              new { id.Numero },
                                                              cancellationToken: cancellationToken);

        // Enrichment attaches AdresseCourrier, Detenteur and InfoCheptel to the row, so it has to
        // run before BuildEntity.
        await CompleteCheptelAsync(cheptel, cancellationToken);
        return BuildEntity(cheptel);
    }

    public async Task<IReadOnlyCollection<Cheptel>> GetAllActifsAsync(Departement departement,
                                                                      CancellationToken cancellationToken)
    {
        // Passing '%' as the production leaves the pattern as "%", so no production filter
        // applies.
        return await GetAllActifsAsync(departement, '%', cancellationToken);
    }

    public async Task<IReadOnlyCollection<TiersCheptelId>> GetAllActifsIdAsync(Departement departement,
                                                                               CancellationToken cancellationToken)
    {
        return await GetAllActifsIdAsync(departement, '%', cancellationToken);
    }

    public async Task<IReadOnlyCollection<Cheptel>> GetAllActifsAsync(Departement departement, char production,
                                                                      CancellationToken cancellationToken)
    {
        // Each enum value maps to a fixed prefix test on the cheptel number, and Quarelia covers
        // both 67 and 68. Any other department throws before a query is sent. Only constant text
        // from this switch is inlined into the SQL.
        string deptSql = departement switch
        {
            Departement._67 => "(a.Cheptel LIKE '67%')",
            Departement._68 => "(a.Cheptel LIKE '68%')",
            Departement._57 => "(a.Cheptel LIKE '57%')",
            Departement._52 => "(a.Cheptel LIKE '52%')",
            Departement.Quarelia => "((a.Cheptel LIKE '67%') OR (a.Cheptel LIKE '68%'))",
            _ => throw new NotImplementedException($"La recherche sur le département '{departement}' n'est pas prévue pour le moment.")
        };

        // The subquery picks active cheptel numbers, and the inner join keeps only those that also
        // appear in the latest-detenteur view.
        string sql = $"SELECT ch.*\n" +
                     $"FROM (SELECT a.Cheptel\n" +
                     $"      FROM {BuildDbObjectName("belterex.V_ELEVEURS_ACTIF")} a\n" +
                     $"      WHERE ({deptSql} AND (a.Productions LIKE @FiltrePrd))) filter\n" +
                     $"INNER JOIN {BuildDbObjectName("belterex.V_CheptelAsTiers_DernierDet")} ch\n" +
                     $"ON (filter.Cheptel = ch.NumeroTiers);";

        // With production 'L' the pattern becomes "%L%" and matches any Productions value
        // containing L. With '%' it stays "%" and matches any non-null value.
        string prdSql = "%";
        if (production != '%')
        {
            prdSql = $"%{production}%";
        }

        var cheptels = await DB.QueryAsync(sql.Flatten(),
                                           new { FiltrePrd = prdSql },
                                           cancellationToken: cancellationToken);

        await CompleteCheptelsCollectionAsync(cheptels, cancellationToken);

        return BuildEntities(cheptels).AsReadOnly();
    }

    public async Task<IReadOnlyCollection<TiersCheptelId>> GetAllActifsIdAsync(Departement departement,
                                                                               char production,
                                                                               CancellationToken cancellationToken)
    {
        string deptSql = departement switch
        {
            Departement._67 => "(a.Cheptel LIKE '67%')",
            Departement._68 => "(a.Cheptel LIKE '68%')",
            Departement._57 => "(a.Cheptel LIKE '57%')",
            Departement._52 => "(a.Cheptel LIKE '52%')",
            Departement.Quarelia => "((a.Cheptel LIKE '67%') OR (a.Cheptel LIKE '68%'))",
            _ => throw new NotImplementedException($"La recherche sur le département '{departement}' n'est pas prévue pour le moment.")
        };

        // Only the four columns the identifier needs are selected, which keeps the result light
        // because no enrichment follows.
        string sql = $"SELECT ch.NumeroTiers,\n" +
                     $"       ch.CodeBellemex,\n" +
                     $"       ch.NumDetenteur,\n" +
                     $"       ch.DtDebActivite\n" +
                     $"FROM (SELECT a.Cheptel\n" +
                     $"      FROM {BuildDbObjectName("belterex.V_ELEVEURS_ACTIF")} a\n" +
                     $"      WHERE ({deptSql} AND (a.Productions LIKE @FiltrePrd))) filter\n" +
                     $"INNER JOIN {BuildDbObjectName("belterex.V_CheptelAsTiers_DernierDet")} ch\n" +
                     $"ON (filter.Cheptel = ch.NumeroTiers);";

        string prdSql = "%";
        if (production != '%')
        {
            prdSql = $"%{production}%";
        }

        var cheptels = await DB.QueryAsync(sql.Flatten(),
                                           new { FiltrePrd = prdSql },
                                           cancellationToken: cancellationToken);

        IEnumerable<dynamic> result = cheptels;
        var ids = new List<TiersCheptelId>();

        foreach (var cheptel in result)
        {
            // The country code is fixed to "FR", and the column values are passed as they come
            // from the dynamic row.
            TiersCheptelId id = new("FR",
                                    cheptel.NumeroTiers, cheptel.CodeBellemex,
                                    cheptel.NumDetenteur,
                                    cheptel.DtDebActivite);

            ids.Add(id);
        }

        return ids.AsReadOnly();
    }

    private async Task CompleteCheptelsCollectionAsync(IEnumerable<dynamic>? cheptels, CancellationToken cancellationToken)
    {
        // A null collection is treated as nothing to enrich.
        if (cheptels is null) { return; }

        foreach (var cheptel in cheptels)
        {
            // Rows are enriched one after another, each awaiting its own query.
            await CompleteCheptelAsync(cheptel, cancellationToken);
        }
    }

    private async Task CompleteCheptelAsync(dynamic? cheptel, CancellationToken cancellationToken)
    {
        if (cheptel is null) { return; }

        // TypeTiers is cast to the TypologieTiers enum and DtDebActivite to DateTime, so a null
        // DtDebActivite makes this conversion throw.
        TiersId id = new(cheptel.NumeroTiers,
                         (TypologieTiers)cheptel.TypeTiers, cheptel.CodeBellemex,
                         cheptel.NumDetenteur,
                         (DateTime)cheptel.DtDebActivite);

        // The three repositories are resolved from the service provider on every call. They only
        // supply SQL text, and the query runs on this repository's connection.
        var adrServ = ServiceProvider.GetRequiredService<IAdressesCourrierRepository>();
        var detServ = ServiceProvider.GetRequiredService<IDetenteursRepository>();
        var infServ = ServiceProvider.GetRequiredService<IInfosCheptelRepository>();

        // The three fragments form one batch whose statement order must match the reads below.
        // nameof passes the parameter names "Numero" and "NumeroDetenteur", which the anonymous
        // parameter object supplies.
        string sql = adrServ.BuildSqlById(nameof(id.Numero));
        sql += detServ.BuildSqlById(nameof(id.NumeroDetenteur));
        sql += infServ.BuildSqlById(nameof(id.Numero));

        dynamic result = await DB.QueryMultipleAsync(multi =>
                                                     {
                                                         dynamic buffer = new ExpandoObject();

                                                         // Each ReadSingleOrDefault consumes the next result
                                                         // set in batch order. It gives null when that set is
                                                         // empty and throws when it holds more than one row.
                                                         buffer.AdresseCourrier = multi.ReadSingleOrDefault();
                                                         buffer.Detenteur = multi.ReadSingleOrDefault();
                                                         buffer.InfoCheptel = multi.ReadSingleOrDefault();

                                                         return buffer;
                                                     }, sql.Flatten(), new { id.Numero, id.NumeroDetenteur },
                                                     cancellationToken: cancellationToken);

        // The results are added as new members of the same dynamic row, so the caller's collection
        // now carries them.
        cheptel.AdresseCourrier = result.AdresseCourrier;
        cheptel.Detenteur = result.Detenteur;
        cheptel.InfoCheptel = result.InfoCheptel;
    }
}
