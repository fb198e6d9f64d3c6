/*
 * Attaches address data to dynamic enterprise rows and counts rows that share an EntNumDet. For
 * each row, CompleteEnterpriseAsync resolves the address repository and concatenates four
 * single-address queries. It then runs them in one batch and copies each result onto the row as a
 * property. CompleteEnterpriseCollectionAsync repeats this row by row, so a list of n enterprises
 * costs n extra round trips.
 */
using GallaTor.Extensions;
using Lordaren.Elevage.Bellemex;
using Lordaren.Elevage.Bellemex.Entities;
using Lordaren.Elevage.Bellemex.StrongIds;
using Dapper;
using Microsoft.Extensions.DependencyInjection;
using System.Dynamic;

namespace Lordaren.Elevage.Bellemex.Repositories
{
    public partial class EntrepriseBellemexRepository
    {
        public async Task<int> GetCountNumDetenteurAsync(string numDetenteur, CancellationToken cancellationToken)
        {
            // This counts matching rows instead of taking TOP(1), so callers can tell when several
            // rows share one EntNumDet.
            string sql = $"SELECT COUNT(*) FROM {this.SqlTableName} WHERE EntNumDet=@numDetenteur;";
            return await this.DB.ExecuteScalarAsync<int>(sql.Flatten(), new { numDetenteur = numDetenteur }, cancellationToken: cancellationToken);
        }

        private async Task CompleteEnterpriseCollectionAsync(IEnumerable<dynamic>? entreprises, CancellationToken cancellationToken)
        {
            // A null sequence is skipped, so callers can pass a query result straight through.
            if (entreprises != null)
            {
                foreach (dynamic entreprise in entreprises)
                {
                    await this.CompleteEnterpriseAsync(entreprise, cancellationToken);
                }
            }
            return;
        }

        private async Task CompleteEnterpriseAsync(dynamic? entreprise, CancellationToken cancellationToken)
        {
            if (entreprise == null)
            {
                return;
            }

            // The row's EntId is wrapped in the strong id and passed back as an anonymous
            // parameter named EntId, the same name handed to BuildSqlById.
            EntrepriseBellemexId enterpriseId = new EntrepriseBellemexId(entreprise.EntId);
            IAdresseBellemexRepository aor = this.ServiceProvider.GetRequiredService<IAdresseBellemexRepository>();
            string sql = aor.BuildSqlById(nameof(EntrepriseBellemexId.EntId), BellemexTableType.Entreprise, BellemexAdresseType.Juridique);
            sql += aor.BuildSqlById(nameof(EntrepriseBellemexId.EntId), BellemexTableType.Entreprise, BellemexAdresseType.Correspondance);
            sql += aor.BuildSqlById(nameof(EntrepriseBellemexId.EntId), BellemexTableType.Entreprise, BellemexAdresseType.Facturation);
            sql += aor.BuildSqlById(nameof(EntrepriseBellemexId.EntId), BellemexTableType.Entreprise, BellemexAdresseType.Livraison);

            // The reads must follow the order in which the four queries were appended; changing
            // either order would put addresses under the wrong property.
            dynamic models = await this.DB.QueryMultipleAsync(multi =>
                {
                    dynamic retval = new ExpandoObject();
                    // When a query finds no address, ReadSingleOrDefault yields null for that
                    // property.
                    retval.AdresseJuridique = multi.ReadSingleOrDefault();
                    retval.AdresseCorrespondance = multi.ReadSingleOrDefault();
                    retval.AdresseFacturation = multi.ReadSingleOrDefault();
                    retval.AdresseLivraison = multi.ReadSingleOrDefault();
                    return retval;
                },
                sql.Flatten(),
                new { enterpriseId.EntId },
                cancellationToken: cancellationToken);

            entreprise.AdresseJuridique = models.AdresseJuridique;
            entreprise.AdresseCorrespondance = models.AdresseCorrespondance;
            entreprise.AdresseFacturation = models.AdresseFacturation;
            entreprise.AdresseLivraison = models.AdresseLivraison;

            return;
        }
    }
}
