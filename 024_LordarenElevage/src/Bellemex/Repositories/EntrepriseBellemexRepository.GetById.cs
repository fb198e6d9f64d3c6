/*
 * Three lookups each fetch at most one enterprise row: one by EntCodeId, one by the strongly typed
 * id, and one by EntNumDet. Each attaches the row's addresses and then maps the row to an entity,
 * or returns null when no row matches. The EntCodeId and EntNumDet lookups build their SQL inline
 * with TOP(1). The id lookup first converts the id to the model key, then takes its SQL and
 * parameters from the table mapper.
 */
using GallaTor.Extensions;
using GallaTor.Data.Repositories;
using Lordaren.Elevage.Bellemex.Entities;
using Lordaren.Elevage.Bellemex.Models;
using Lordaren.Elevage.Bellemex.StrongIds;
using Dapper;

namespace Lordaren.Elevage.Bellemex.Repositories
{
    public partial class EntrepriseBellemexRepository
    {
        public async Task<EntrepriseBellemex?> GetByCodeBellemexAsync(
            string codeBellemex,
            CancellationToken cancellationToken)
        {
            // TOP(1) limits the result to one row, so QuerySingleOrDefaultAsync does not throw
            // when several rows share the same code.
            string sql = $"SELECT TOP(1) * FROM {this.SqlTableName} WHERE EntCodeId=@codeBellemex;";
            dynamic? resultat = await this.DB.QuerySingleOrDefaultAsync(
                    sql.Flatten(),
                    new { codeBellemex = codeBellemex },
                    cancellationToken: cancellationToken);

            // This call runs before the null check because CompleteEnterpriseAsync returns at once
            // for a null row.
            await this.CompleteEnterpriseAsync(resultat, cancellationToken);
            return (resultat == null) ? null : this.BuildEntity(resultat);
        }

        public async Task<EntrepriseBellemex?> GetByIdAsync(
            EntrepriseBellemexId id,
            CancellationToken cancellationToken)
        {
            EnterpriseModelKey key = this.Mapper.Map<EnterpriseModelKey>(id);
            SqlQueryInfo sqlQueryInfo = this.TableMapper.GetSelectById(key);
            dynamic? entreprise = await this.DB.QuerySingleOrDefaultAsync(
                this.RewriteSqlTableName(sqlQueryInfo.SqlText),
                sqlQueryInfo.QueryParameters,
                cancellationToken: cancellationToken);

            await this.CompleteEnterpriseAsync(entreprise, cancellationToken);
            return (entreprise == null) ? null : this.BuildEntity(entreprise);
        }

        public async Task<EntrepriseBellemex?> GetByNumDetenteurAsync(
            string numDetenteur,
            CancellationToken cancellationToken)
        {
            string sql = $"SELECT TOP(1) * FROM {this.SqlTableName} WHERE EntNumDet=@numDetenteur;";
            dynamic? resultat = await this.DB.QuerySingleOrDefaultAsync(
                    sql.Flatten(),
                    new { numDetenteur = numDetenteur },
                    cancellationToken: cancellationToken);

            await this.CompleteEnterpriseAsync(resultat, cancellationToken);
            return (resultat == null) ? null : this.BuildEntity(resultat);
        }
    }
}
