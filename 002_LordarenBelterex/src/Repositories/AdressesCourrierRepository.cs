using GallaTor.Data;
using GallaTor.Data.Repositories;
using Lordaren.Belterex.Entities;
using Lordaren.Belterex.Models;
using Lordaren.Belterex.StrongIds;
using Lordaren.Core.Data;
using Dapper;

namespace Lordaren.Belterex.Repositories;

/// <summary>Accès aux données <see cref="AdresseCourrier"/>.</summary>
public class AdressesCourrierRepository :
        BaseSelectOnlyRepository<AdresseCourrier, PaysCheptelId, AdresseCourrierModel, PaysCheptelModelKey>, IAdressesCourrierRepository
{
    /// <inheritdoc cref="BaseSelectOnlyRepository{TEntity,TId,TModel,TModelKey}.BaseSelectOnlyRepository"/>
    public AdressesCourrierRepository(IRepositoryServicesAggregate services) : base(services, LordarenDatabases.BelterexIpg, "belterex.ADR")
    {
    }

    /// <summary>Génère la requête SQL permettant de lire une adresse courrier à partir de l'identifiant unique.</summary>
    /// <param name="numCheptelParamName">Nom du paramètre de requête qui représente le numéro de cheptel.</param>
    /// <returns>Requête SQL.</returns>
    public string BuildSqlById(string numCheptelParamName)
    {
        // Les coordonnées de l'exploitation en France se trouvent à l'adresse CP/Cheptel='FR'/<numcheptel>
        var sql = $"SELECT * FROM {SqlTableName}\n                     WHERE CpCheptel='FR' AND Cheptel=@{numCheptelParamName};";

        // Only the parameter name is inlined, without its '@'. The herd number itself travels as a
        // query parameter, and the caller must bind it under exactly that name. For example,
        // "NumCheptel" gives "...WHERE CpCheptel='FR' AND Cheptel=@NumCheptel;". Only rows whose
        // country code is 'FR' can match.
        return sql;
    }
}
