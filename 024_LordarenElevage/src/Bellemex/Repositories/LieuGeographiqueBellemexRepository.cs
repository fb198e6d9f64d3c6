/*
 * Reads geographic places from the bellemex.LIEUGEOGRAPHIQUE table of the Elevage database and
 * turns them into entities, without any write operations. Each lookup first fetches raw rows as
 * dynamic objects. It then passes them through CompleteLieuGeographiqueAsync, which runs a second
 * query per row to attach the legal address. Only after that does BuildEntity or BuildEntities map
 * them, so the address is present when mapping happens.
 */
using GallaTor.Data;
using GallaTor.Data.Repositories;
using GallaTor.Extensions;
using Lordaren.Belterex.StrongIds;
using Lordaren.Core.Data;
using Lordaren.Elevage.Bellemex.Entities;
using Lordaren.Elevage.Bellemex.Models;
using Lordaren.Elevage.Bellemex.StrongIds;
using Microsoft.Extensions.DependencyInjection;

namespace Lordaren.Elevage.Bellemex.Repositories
{
    public class LieuGeographiqueBellemexRepository : RootReadOnlyRepository<LieuGeographiqueBellemex, LieuGeographiqueBellemexId, LieuGeographiqueModel, LieuGeographiqueModelKey>, ILieuGeographiqueBellemexRepository
    {
        public LieuGeographiqueBellemexRepository(IRepositoryServicesAggregate services)
            : base(services, LordarenDatabases.Elevage, false, "bellemex.LIEUGEOGRAPHIQUE")
        {
        }

        public async Task<LieuGeographiqueBellemex> GetByIdAsync(LieuGeographiqueBellemexId id, CancellationToken cancellationToken)
        {
            // The strong id is mapped to the table key so the base TableMapper can generate the
            // select; its SQL text still goes through RewriteSqlTableName before running.
            var key = Mapper.Map<LieuGeographiqueModelKey>(id);
            var sql = TableMapper.GetSelectById(key);

            // When no row matches, model stays null, and the completion step below returns without
            // querying addresses.
            dynamic model = await DB.QuerySingleOrDefaultAsync(RewriteSqlTableName(sql.SqlText), sql.QueryParameters, cancellationToken: cancellationToken);

            await CompleteLieuGeographiqueAsync(model, cancellationToken);

            return BuildEntity(model);
        }

        public async Task<LieuGeographiqueBellemex> GetByCheptelAsync(PaysCheptelId id, CancellationToken cancellationToken)
        {
            var sql = $"SELECT * FROM {SqlTableName} WHERE LgNumId=@PaysNumeroCheptel;";

            // The anonymous object's property name PaysNumeroCheptel supplies the
            // @PaysNumeroCheptel parameter, compared against the LgNumId column.
            dynamic model = await DB.QuerySingleOrDefaultAsync(sql.Flatten(), new { id.PaysNumeroCheptel }, cancellationToken: cancellationToken);

            await CompleteLieuGeographiqueAsync(model, cancellationToken);

            return BuildEntity(model);
        }

        public async Task<LieuGeographiqueBellemex> GetByCodeIdentificationAsync(string codeIdentification, CancellationToken cancellationToken)
        {
            var sql = $"SELECT * FROM {SqlTableName} WHERE LgCodeIdentification=@codeIdentification;";

            dynamic model = await DB.QuerySingleOrDefaultAsync(sql.Flatten(), new { codeIdentification }, cancellationToken: cancellationToken);

            await CompleteLieuGeographiqueAsync(model, cancellationToken);

            return BuildEntity(model);
        }

        public async Task<IReadOnlyCollection<LieuGeographiqueBellemex>> GetAllAsync(CancellationToken cancellationToken)
        {
            var sql = TableMapper.GetSelectAll();

            var models = await DB.QueryAsync(RewriteSqlTableName(sql.SqlText), cancellationToken: cancellationToken);

            // Addresses are attached row by row, so a result of n places costs n additional
            // address queries.
            await CompleteLieuGeographiqueCollectionAsync(models, cancellationToken);

            return BuildEntities(models).AsReadOnly();
        }

        public async Task<IReadOnlyCollection<LieuGeographiqueBellemex>> GetAllByEntrepriseAsync(EntrepriseBellemexId id, CancellationToken cancellationToken)
        {
            var sql = $@"SELECT * FROM {SqlTableName} WHERE LgEntId=@EntId;";

            // The EntId property of the id binds to @EntId and filters on LgEntId.
            var models = await DB.QueryAsync(sql.Flatten(), new { id.EntId }, cancellationToken: cancellationToken);

            await CompleteLieuGeographiqueCollectionAsync(models, cancellationToken);

            return BuildEntities(models).AsReadOnly();
        }

        public async Task<IReadOnlyCollection<LieuGeographiqueBellemex>> GetAllByEtablissementAsync(EtablissementBellemexId id, CancellationToken cancellationToken)
        {
            var sql = $"SELECT * FROM {SqlTableName} WHERE LgEtaId=@LocId;";

            // The LocId property of the establishment id binds to @LocId against the LgEtaId
            // column.
            var models = await DB.QueryAsync(sql.Flatten(), new { id.LocId }, cancellationToken: cancellationToken);

            await CompleteLieuGeographiqueCollectionAsync(models, cancellationToken);

            return BuildEntities(models).AsReadOnly();
        }

        private async Task CompleteLieuGeographiqueCollectionAsync(IEnumerable<dynamic> lieux, CancellationToken cancellationToken)
        {
            // Guards against a null result sequence so the loop below never dereferences it.
            if (lieux is null)
                return;

            // Rows are completed one after another, each awaiting its own address query before the
            // next starts.
            foreach (var lieu in lieux)
                await CompleteLieuGeographiqueAsync(lieu, cancellationToken);
        }

        private async Task CompleteLieuGeographiqueAsync(dynamic lieu, CancellationToken cancellationToken)
        {
            if (lieu is null)
                return;

            var id = new LieuGeographiqueBellemexId(lieu.LgId);
            // The address repository is resolved from the service provider on every call, and
            // GetRequiredService throws if it is not registered.
            var aoRepository = ServiceProvider.GetRequiredService<IAdresseBellemexRepository>();
            // nameof(id.LgId) yields "LgId", so the generated address SQL expects a parameter
            // named LgId, which the anonymous object { id.LgId } below supplies.
            var sqlAdresse = aoRepository.BuildSqlById(nameof(id.LgId), BellemexTableType.LieuGeographique, BellemexAdresseType.Juridique);

            var bind = await DB.QueryMultipleAsync(multi =>
            {
                dynamic lg = new System.Dynamic.ExpandoObject();
                // Only the first result set is read, as at most one row, so a place with no legal
                // address gets null.
                lg.AdresseJuridique = multi.ReadSingleOrDefault();
                return lg;
            }, sqlAdresse.Flatten(), new { id.LgId }, cancellationToken: cancellationToken);

            // The address is written back onto the dynamic row so the later entity build can read
            // it as AdresseJuridique.
            lieu.AdresseJuridique = bind.AdresseJuridique;
        }
    }
}
