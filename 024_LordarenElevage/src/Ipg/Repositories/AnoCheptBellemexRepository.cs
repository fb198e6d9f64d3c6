/*
 * Stores and reads AnoChepBellemex entities. Reads select from the view named by VUE, while
 * inserts, updates and deletes go to the table passed to the base constructor through the
 * inherited Internal helpers. After a successful insert, the POSTINSERTPROC stored procedure runs
 * with no parameters. The GetEntity variants then re-read the row by key through GetByIdAsync.
 * InsertManyAsync wraps all its inserts and the procedure call in one base-class transaction, so a
 * failed row or an exception rolls back the whole batch.
 */
using System.Data;
using GallaTor.Data.Repositories;
using GallaTor.Extensions;
using Lordaren.Core.Data;
using Lordaren.Elevage.Ipg.Entities;
using Lordaren.Elevage.Ipg.Models;
using Lordaren.Elevage.Ipg.StrongIds;
using Microsoft.Extensions.Logging;

namespace Lordaren.Elevage.Ipg.Repositories;

public class AnoCheptBellemexRepository :
    RootUpdatableRepository<AnoChepBellemex, AnoChepBellemexId, AnoChepBellemexModel, AnoChepBellemexModelKey>,
    IAnoCheptBellemexRepository
{
    /// <summary>
    /// All three read methods select from this view rather than from the table the writes target.
    /// </summary>
    private const string VUE = "ipg.V_ANO_CHEP_BELLEMEX";
    /// <summary>
    /// Called without parameters. InsertManyAsync calls it once per batch, not once per row.
    /// </summary>
    private const string POSTINSERTPROC = "ipg.sp_Finalize_ANO_CHEP_BELLEMEX";

    public AnoCheptBellemexRepository(IRepositoryServicesAggregate services)
        : base(services, LordarenDatabases.Elevage, "ipg.ANO_CHEP_BELLEMEX")
    {
    }

    #region READ
    public async Task<IReadOnlyCollection<AnoChepBellemex>> GetAllAsync(CancellationToken cancellationToken)
    {
        var sqlStmt =
            $"""
            SELECT * FROM {BuildDbObjectName(VUE)};
            """.Flatten();

        var query = await DB.QueryAsync(
            sqlStmt,
            cancellationToken: cancellationToken);

        var entities = BuildEntities(query);
        return entities.AsReadOnly();
    }

    public async Task<IReadOnlyCollection<AnoChepBellemex>> GetAllByStatutAsync(char statut, CancellationToken cancellationToken)
    {
        // Statut is bound as a parameter. Only the view name is spliced into the SQL text.
        var sqlStmt =
            $"""
            SELECT * FROM {BuildDbObjectName(VUE)}
                     WHERE Statut = @statut;
            """.Flatten();

        var query = await DB.QueryAsync(
            sqlStmt,
            new { statut },
            cancellationToken: cancellationToken);

        var entities = BuildEntities(query);
        return entities.AsReadOnly();
    }

    public async Task<AnoChepBellemex?> GetByIdAsync(AnoChepBellemexId id, CancellationToken cancellationToken)
    {
        // Matches all three key parts. The parameter names differ from the column names:
        // CodeBellemex is bound to CodeEntBellemex and IndicateurSynchronisation to Synchro.
        var sqlStmt =
            $"""
            SELECT * FROM {BuildDbObjectName(VUE)}
                     WHERE ((Cheptel = @Cheptel) AND (CodeEntBellemex = @CodeBellemex) AND (Synchro = @IndicateurSynchronisation));
            """.Flatten();

        // Gives no row when the key is absent, which the nullable return type allows for.
        var query = await DB.QuerySingleOrDefaultAsync(
            sqlStmt,
            new
            {
                Cheptel = id.Cheptel,
                CodeBellemex = id.CodeBellemex,
                IndicateurSynchronisation = id.IndicateurSynchronisation,
            },
            cancellationToken: cancellationToken);

        return BuildEntity(query);
    }
    #endregion

    #region CREATE
    public async Task<bool> InsertWithPkAsync(AnoChepBellemex entity, CancellationToken cancellationToken)
    {
        var success = await InternalInsertWithPkAsync(entity, cancellationToken);
        // When the insert reports failure, the procedure is skipped and false is returned.
        if (!success)
            return success;

        _ = await DB.ExecuteAsync(
            BuildDbObjectName(POSTINSERTPROC),
            commandType: CommandType.StoredProcedure,
            cancellationToken: cancellationToken);

        return true;
    }

    public async Task<AnoChepBellemex?> InsertGetEntityWithPkAsync(AnoChepBellemex entity, CancellationToken cancellationToken)
    {
        var success = await InternalInsertWithPkAsync(entity, cancellationToken);
        if (!success)
            return null;

        _ = await DB.ExecuteAsync(
            BuildDbObjectName(POSTINSERTPROC),
            commandType: CommandType.StoredProcedure,
            cancellationToken: cancellationToken);

        // Re-reading through the view returns the stored state rather than the entity passed in.
        // The result is null if the view does not show the new row.
        return await GetByIdAsync(entity.Id, cancellationToken);
    }

    public async Task<bool> InsertManyAsync(IEnumerable<AnoChepBellemex> entities, CancellationToken cancellationToken)
    {
        var trUid = BeginTransaction();
        try
        {
            // Stops at the first insert that returns false, rolls back the rows already inserted
            // in this transaction and never runs the procedure. An empty sequence inserts nothing
            // but still runs the procedure, commits and returns true.
            foreach (var entity in entities)
            {
                var success = await InternalInsertWithPkAsync(entity, cancellationToken);
                if (!success)
                {
                    RollbackTransaction(trUid);
                    return false;
                }
            }

            _ = await DB.ExecuteAsync(
                BuildDbObjectName(POSTINSERTPROC),
                commandType: CommandType.StoredProcedure,
                cancellationToken: cancellationToken);

            CommitTransaction(trUid);
            return true;
        }
        catch (Exception ex)
        {
            // Exceptions from any insert or from the procedure are logged and become false after a
            // rollback. Callers therefore never see them thrown from here.
            Logger.LogError(ex, "Une exception s'est produite : {Message}", ex.Message);
            RollbackTransaction(trUid);
            return false;
        }
    }
    #endregion

    #region UPDATE
    public async Task<bool> UpdateAsync(AnoChepBellemex entity, CancellationToken cancellationToken)
    {
        return await InternalUpdateAsync(entity, cancellationToken);
    }

    public async Task<AnoChepBellemex?> UpdateGetEntityAsync(AnoChepBellemex entity, CancellationToken cancellationToken)
    {
        var success = await InternalUpdateAsync(entity, cancellationToken);
        if (!success)
            return null;

#pragma warning disable CS8603 // Possible null reference return.
        return await GetByIdAsync(entity.Id, cancellationToken);
#pragma warning restore CS8603 // Possible null reference return.
    }
    #endregion

    #region DELETE
    public async Task<bool> DeleteAsync(AnoChepBellemexId id,
        CancellationToken cancellationToken)
    {
        // Deletes by the same three-part key that GetByIdAsync matches. No procedure runs
        // afterwards.
        return await InternalDeleteAsync(id, cancellationToken);
    }
    #endregion
}
