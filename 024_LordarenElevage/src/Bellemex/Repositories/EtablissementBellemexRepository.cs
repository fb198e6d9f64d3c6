/*
 * Reads establishment rows from bellemex.LOCATION with Dapper and turns them into
 * EtablissementBellemex entities. Each public query fetches the matching rows as dynamic objects,
 * then passes them through CompleteEtablissementAsync before BuildEntity or BuildEntities runs.
 * That step adds the legal and the mailing address to each row by running one extra
 * multi-statement query per row. Lookups run by id, by company, by SIRET, by the numagrit value or
 * by the establishment code, or they return every row.
 */
using GallaTor.Data.Repositories;
using GallaTor.Domain;
using GallaTor.Extensions;
using Dapper;
using System.Linq.Expressions;
using Lordaren.Core.Data;
using Lordaren.Elevage.Bellemex.StrongIds;
using Microsoft.Extensions.DependencyInjection;
using Lordaren.Elevage.Bellemex.Entities;

namespace Lordaren.Elevage.Bellemex.Repositories;

/// <summary>
/// Read-only repository over bellemex.LOCATION. Every public method fills in the legal and mailing
/// addresses before building entities.
/// </summary>
public class EtablissementBellemexRepository : RootReadOnlyRepository<EtablissementBellemex, EtablissementBellemexId, Models.LocationModel, Models.LocationModelKey>, IEtablissementBellemexRepository
{
    public EtablissementBellemexRepository(IRepositoryServicesAggregate services) : base(services, LordarenDatabases.Elevage, false, "bellemex.LOCATION")
    { }

    public async Task<EtablissementBellemex?> GetByIdAsync(EtablissementBellemexId id, CancellationToken cancellationToken)
    {
        // The strong id is mapped to the table's key model so that TableMapper can generate the
        // select-by-key statement and its parameters.
        var modelKey = Mapper.Map<Models.LocationModelKey>(id);
        var sqlInfo = TableMapper.GetSelectById(modelKey);
        var etablissement = await DB.QuerySingleOrDefaultAsync(RewriteSqlTableName(sqlInfo.SqlText), sqlInfo.QueryParameters, cancellationToken: cancellationToken);
        // QuerySingleOrDefaultAsync yields null when no row matches, and
        // CompleteEtablissementAsync returns at once in that case.
        await CompleteEtablissementAsync(etablissement, cancellationToken);
        return BuildEntity(etablissement);
    }

    public async Task<IReadOnlyCollection<EtablissementBellemex>> GetAllAsync(CancellationToken cancellationToken)
    {
        var sqlInfo = TableMapper.GetSelectAll();
        var etablissements = await DB.QueryAsync(RewriteSqlTableName(sqlInfo.SqlText), cancellationToken: cancellationToken);
        await CompleteEtablissementCollectionAsync(etablissements, cancellationToken);
        return BuildEntities(etablissements).AsReadOnly();
    }

    public async Task<IReadOnlyCollection<EtablissementBellemex>> GetAllByEntrepriseAsync(EntrepriseBellemexId id, CancellationToken cancellationToken)
    {
        // Only the table name is interpolated into the SQL. The entreprise id travels as the
        // @EntId parameter through the anonymous object on the next line.
        string SqlText = @$"SELECT * FROM {SqlTableName} WHERE LocEntId=@EntId;";
        var etablissements = await DB.QueryAsync(SqlText.Flatten(), new { id.EntId }, cancellationToken: cancellationToken);
        await CompleteEtablissementCollectionAsync(etablissements, cancellationToken);
        return BuildEntities(etablissements).AsReadOnly();
    }

    public async Task<IReadOnlyCollection<EtablissementBellemex>> GetAllBySiretAsync(string siret, CancellationToken cancellationToken)
    {
        string SqlText = @$"SELECT * FROM {SqlTableName} WHERE LocSiret=@siret;";
        var etablissements = await DB.QueryAsync(SqlText.Flatten(), new { siret }, cancellationToken: cancellationToken);
        await CompleteEtablissementCollectionAsync(etablissements, cancellationToken);
        return BuildEntities(etablissements).AsReadOnly();
    }

    public async Task<IReadOnlyCollection<EtablissementBellemex>> GetAllByNumagritAsync(string numagrit, CancellationToken cancellationToken)
    {
        string SqlText = @$"SELECT * FROM {SqlTableName} WHERE LocNumagrit=@numagrit;";
        var etablissements = await DB.QueryAsync(SqlText.Flatten(), new { numagrit }, cancellationToken: cancellationToken);
        await CompleteEtablissementCollectionAsync(etablissements, cancellationToken);
        return BuildEntities(etablissements).AsReadOnly();
    }

    public async Task<IReadOnlyCollection<EtablissementBellemex>> GetAllByCodeEtablissementAsync(string codeEtablissement, CancellationToken cancellationToken)
    {
        string SqlText = @$"SELECT * FROM {SqlTableName} WHERE LocEtabId=@codeEtablissement;";
        var etablissements = await DB.QueryAsync(SqlText.Flatten(), new { codeEtablissement }, cancellationToken: cancellationToken);
        await CompleteEtablissementCollectionAsync(etablissements, cancellationToken);
        return BuildEntities(etablissements).AsReadOnly();
    }

    /// <summary>
    /// Completes rows one at a time in sequence, so n rows cost n extra round trips to the
    /// database.
    /// </summary>
    async Task CompleteEtablissementCollectionAsync(IEnumerable<dynamic>? etablissements, CancellationToken cancellationToken)
    {
        if (etablissements == null) { return; }

        foreach (var etablissement in etablissements)
        {
            await CompleteEtablissementAsync(etablissement, cancellationToken);
        }
    }

    async Task CompleteEtablissementAsync(dynamic? etablissement, CancellationToken cancellationToken)
    {
        if (etablissement == null) { return; }

        // The row's LocId is wrapped in the strong id and then read back as the single LocId
        // parameter that both address statements share.
        EtablissementBellemexId id = new(etablissement.LocId);
        // The address repository is resolved from the service provider on every call, not held in
        // a field.
        var adresseRepository = ServiceProvider.GetRequiredService<IAdresseBellemexRepository>();
        var SqlText = adresseRepository.BuildSqlById("LocId", BellemexTableType.Location, BellemexAdresseType.Juridique);
        SqlText += adresseRepository.BuildSqlById("LocId", BellemexTableType.Location, BellemexAdresseType.Correspondance);
        // The result sets are read in the order the statements were appended: legal first, then
        // mailing. Swapping either pair would swap the addresses. ReadSingleOrDefault gives null
        // for an empty set and throws if a set holds more than one row.
        dynamic resultEtablissement = await DB.QueryMultipleAsync(multi =>
            {
                dynamic returnEtablissement = new System.Dynamic.ExpandoObject();
                returnEtablissement.AdresseJuridique = multi.ReadSingleOrDefault();
                returnEtablissement.AdresseCorrespondance = multi.ReadSingleOrDefault();
                return returnEtablissement;
            }, SqlText.Flatten(), new { id.LocId }, cancellationToken: cancellationToken
        );
        // Copies the two address rows onto the dynamic location row, so the entity builder
        // receives them with the rest of the columns.
        etablissement.AdresseJuridique = resultEtablissement.AdresseJuridique;
        etablissement.AdresseCorrespondance = resultEtablissement.AdresseCorrespondance;
    }
}
