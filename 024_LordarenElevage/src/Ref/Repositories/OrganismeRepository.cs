namespace Lordaren.Elevage.Ref.Repositories
{
    using GallaTor.Data;
    using GallaTor.Data.Repositories;
    using GallaTor.Domain.DataModels;
    using GallaTor.Domain.Repositories;
    using GallaTor.Extensions;
    using Lordaren.Core.Data;
    using Lordaren.Elevage.Ref.DataModels;
    using Lordaren.Elevage.Ref.Entities;
    using Lordaren.Elevage.Ref.StrongIds;
    using System;
    using System.Collections.Generic;
    using System.Dynamic;
    using System.Linq;
    using System.Threading;
    using System.Threading.Tasks;

    /// <summary>
    /// Repository de gestion des organisme.
    /// </summary>
    public class OrganismeRepository : BaseCrudWithUserRepository<Organisme, OrganismeId, OrganismeEntity, OrganismeEntityKey>,
        IOrganismeRepository {

        /// <summary>
        /// Utilisé pour l'injection de dépendance.
        /// </summary>
        /// <param name="services">Agrégat de services de repository.</param>
        public OrganismeRepository(IRepositoryServicesAggregate services)
            : base(services, LordarenDatabases.Elevage, "ref.ORGANISME") {
        }

        /// <summary>
        /// Retourne les organismes suivant un filtre
        /// </summary>
        /// <param name="withExterne">true si on doit ramener les organismes externes</param>
        /// <param name="dateRecherche">date à laquelle chercher les organismes actifs</param>
        /// <param name="comptaId">comptabilite à ramener (null pour toutes)</param>
        /// <param name="cancellationToken">Jeton d'annulation propagé par l'appelant pour interrompre l'opération asynchrone.</param>
        /// <returns>Les organismes concernés</returns>
        public async Task<IReadOnlyCollection<Organisme>> GetAllByFilerAsync(bool? withExterne, DateOnly? dateRecherche, ComptabiliteId comptaId, CancellationToken cancellationToken) {
            List<string> whereClauses = new List<string>();
            var parameters = new ExpandoObject();

            // External organisations are filtered out only when the flag is explicitly false; null
            // and true both add no condition, so externals are then included.
            if (withExterne is not null && !withExterne.Value) {
                parameters.TryAdd("estExterne", 0);
                whereClauses.Add($"({nameof(OrganismeEntity.EstExterne)}=@estExterne)");
            }

            // An organisation is active on the search date when its start is on or before that
            // date and its end is absent or strictly after it, e.g. an end of the fifteenth
            // excludes the fifteenth itself.
            if (dateRecherche is not null) {
                parameters.TryAdd("dtRech", dateRecherche.Value);
                whereClauses.Add($"(({nameof(OrganismeEntity.DtDebValidite)}<=@dtRech) AND (({nameof(OrganismeEntity.DtFinValidite)} IS NULL) OR ({nameof(OrganismeEntity.DtFinValidite)}>@dtRech)))");
            }

            // A null accounting unit means every accounting unit; otherwise only organisations
            // whose code matches exactly are kept.
            if (comptaId is not null) {
                parameters.TryAdd("cptId", comptaId.CptId);
                whereClauses.Add($"({nameof(OrganismeEntity.CdComptabilite)}=@cptId)");
            }
            // With no condition at all, the generic full read is used instead of building a WHERE
            // clause that would be empty.
            if (whereClauses.Count == 0) {
                return await GetAllAsync(cancellationToken);
            }
            // Column names come from the entity property names, so renaming a property changes the
            // SQL; values are always passed as parameters, never inlined.
            var sql = @$"SELECT * FROM {SqlTableName}
                     WHERE ({string.Join(" AND ", whereClauses)})
                     ORDER BY {nameof(OrganismeEntityKey.IdOrganisme)} ASC;".Flatten();
            var entities = await DB.QueryAsync<OrganismeEntity>(sql, parameters, cancellationToken: cancellationToken);
            return BuildDataModels(entities);

        }
    }
}
