/*
 * Loads every enterprise row, attaches its four addresses to each row, and then turns the rows
 * into a read-only collection of entities.
 */
using GallaTor.Data.Repositories;
using GallaTor.Extensions;
using Lordaren.Elevage.Bellemex;
using Lordaren.Elevage.Bellemex.Entities;
using Lordaren.Elevage.Bellemex.StrongIds;
using Dapper;

namespace Lordaren.Elevage.Bellemex.Repositories
{
    public partial class EntrepriseBellemexRepository
    {
        public async Task<IReadOnlyCollection<EntrepriseBellemex>> GetAllAsync(
            CancellationToken cancellationToken)
        {
            SqlQueryInfo sqlQueryInfo = this.TableMapper.GetSelectAll();
            // Rows come back as dynamic objects, so the address step can set extra properties on
            // each one before the rows are mapped.
            IEnumerable<dynamic>? models = await this.DB.QueryAsync(
                this.RewriteSqlTableName(sqlQueryInfo.SqlText),
                cancellationToken: cancellationToken);

            await this.CompleteEnterpriseCollectionAsync(models, cancellationToken);

            return this.BuildEntities(models).AsReadOnly();
        }
    }
}
