/*
 * Reads enterprises as third parties from a database view and turns each row into an
 * EntrepriseTiers entity. Every lookup follows the same path: query the view as untyped dynamic
 * rows, call CompleteEnterpriseAsync to attach the four Bellemex addresses to each row, then hand
 * the enriched row to BuildEntity or BuildEntities. The address step runs a second batched query
 * keyed on the row's ExternalTableId. Entities are built only after that step, so the address
 * properties are present when mapping runs.
 */
using GallaTor.Data;
using GallaTor.Data.Repositories;
using GallaTor.Domain.Repositories;
using GallaTor.Extensions;
using Lordaren.Core.Data;
using Lordaren.Core.Models;
using Lordaren.Elevage.Bellemex.Entities;
using Lordaren.Elevage.Bellemex.Models;
using Lordaren.Elevage.Bellemex.StrongIds;
using Microsoft.Extensions.DependencyInjection;
using System.Dynamic;

namespace Lordaren.Elevage.Bellemex.Repositories
{
      public class
            EntrepriseTiersRepository :
            RootReadOnlyRepository<EntrepriseTiers,
                  EntrepriseTiersId, EnterpriseTiersModel, TiersModelKey>,
            IEntrepriseTiersRepository, IDataSelect<EntrepriseTiers, EntrepriseTiersId>,
            IDapperDbTransaction
      {
            /// <summary>
            /// Binds the read-only base to the Elevage database and the
            /// bellemex.V_ENTERPRISE_As_Tiers view, whose name the raw SQL below reads through
            /// SqlTableName.
            /// </summary>
            public EntrepriseTiersRepository(IRepositoryServicesAggregate services) : base(services, Lordaren.Core.Data.LordarenDatabases.Elevage, false, "bellemex.V_ENTERPRISE_As_Tiers")
            {
            }

            #region DataSelect methods implementations
            // ----------------------------------------------------------------------
            // async Task<IReadOnlyCollection<EntrepriseTiers>> 
            // GetAllAsync(CancellationToken cancellationToken)
            // ----------------------------------------------------------------------
            public async Task<IReadOnlyCollection<EntrepriseTiers>> GetAllAsync(
                CancellationToken cancellationToken)
            {
                  // The generated select-all text is passed through RewriteSqlTableName before
                  // running, and no parameters are needed, hence the null argument.
                  var sqlInfo = TableMapper.GetSelectAll();
                  var entreprises = await DB.QueryAsync(
                     RewriteSqlTableName(sqlInfo.SqlText), null, null, cancellationToken);

                  // Completion must run before BuildEntities so that each row already carries its
                  // addresses when it is mapped.
                  await CompleteEnterpriseCollectionAsync(entreprises, cancellationToken);

                  return BuildEntities(entreprises).AsReadOnly();
            }

            // ----------------------------------------------------------------------
            // async Task<EntrepriseTiers?> 
            // GetByIdAsync(EntrepriseTiersId id, CancellationToken cancellationToken)
            // ----------------------------------------------------------------------
            public async Task<EntrepriseTiers?> GetByIdAsync(EntrepriseTiersId id,
                                                            CancellationToken cancellationToken)
            {
                  // The strongly typed id is converted to the model key that the table mapper uses
                  // to build the WHERE clause and its parameters.
                  var modelKey = Mapper.Map<TiersModelKey>(id);
                  var sqlInfo = TableMapper.GetSelectById(modelKey);

                  // The entreprise object is a dynamic object
                  // to allow adding the sub properties (e.g. the postal address)
                  var entreprise = await DB.QuerySingleOrDefaultAsync<object?>(
                     RewriteSqlTableName(sqlInfo.SqlText), sqlInfo.QueryParameters, null, cancellationToken);

                  // A null row (no match) passes straight through CompleteEnterpriseAsync, and
                  // null is returned below instead of an entity.
                  await CompleteEnterpriseAsync(entreprise, cancellationToken);

                  return entreprise is not null ? BuildEntity(entreprise) : null;
            }

            // ----------------------------------------------------------------------
            // async Task<EntrepriseTiers?> 
            // GetByNumDetenteurAsync(string numDetenteur, CancellationToken cancellationToken)
            // ----------------------------------------------------------------------
            public async Task<EntrepriseTiers?> GetByNumDetenteurAsync(string numDetenteur,
                                                                     CancellationToken cancellationToken)
            {
                  // USE raw SQL because the V_Entreprise_as_Tiers view NumDetenteur column is nullable
                  var sql = $"SELECT TOP(1) * FROM {SqlTableName} WHERE NumDetenteur=@numDetenteur;";
                  // TOP(1) with no ORDER BY means that when several rows share a NumDetenteur, the
                  // row returned is whichever one the database yields first.
                  var entreprise = await DB.QuerySingleOrDefaultAsync<object?>(
                     sql.Flatten(), param: new { numDetenteur }, null, cancellationToken);

                  await CompleteEnterpriseAsync(entreprise, cancellationToken);

                  return entreprise is not null ? BuildEntity(entreprise) : null;
            }

            // ----------------------------------------------------------------------
            // async Task<EntrepriseTiers?> 
            // GetByCodeBellemexAsync(string codeBellemex, CancellationToken cancellationToken)
            // ----------------------------------------------------------------------
            public async Task<EntrepriseTiers?> GetByCodeBellemexAsync(string codeBellemex,
                                                              CancellationToken cancellationToken)
            {
                  // As with NumDetenteur, duplicates of CodeBellemex return a single row whose
                  // choice is not fixed by any ordering.
                  var sql = $"SELECT TOP(1) * FROM {SqlTableName} WHERE CodeBellemex=@codeBellemex;";
                  var entreprise = await DB.QuerySingleOrDefaultAsync<object?>(
                     sql.Flatten(), param: new { codeBellemex }, null, cancellationToken);

                  await CompleteEnterpriseAsync(entreprise, cancellationToken);

                  return entreprise is not null ? BuildEntity(entreprise) : null;
            }

            private async Task CompleteEnterpriseCollectionAsync(
               IEnumerable<object> entreprises, CancellationToken cancellationToken)
            {
                  // A null collection is treated as empty, so nothing is queried.
                  if (entreprises is null)
                  {
                        return;
                  }

                  // Rows are completed one after another, so GetAllAsync issues one extra address
                  // query per enterprise returned.
                  foreach (var entreprise in entreprises)
                  {
                        await CompleteEnterpriseAsync(entreprise, cancellationToken);
                  }
            }

            /// <summary>
            /// Enriches one dynamic view row in place with four address properties, and does
            /// nothing for null.
            /// </summary>
            private async Task CompleteEnterpriseAsync(object? entreprise, CancellationToken cancellationToken)
            {
                  if (entreprise is null)
                  {
                        return;
                  }

                  // Member access on the dynamic row is bound at run time, so a row lacking
                  // ExternalTableId fails here with a runtime binder error.
                  dynamic dynamicEntreprise = entreprise;
                  // The view row must expose ExternalTableId; it is wrapped in an
                  // EntrepriseBellemexId whose EntId becomes the parameter of the address queries.
                  EntrepriseBellemexId id = new EntrepriseBellemexId(dynamicEntreprise.ExternalTableId);

                  // -------------------------
                  // Reading the adresses
                  // -------------------------

                  var adresseRepository = ServiceProvider.GetRequiredService<IAdresseBellemexRepository>();
                  // Four single-address SELECTs for the same EntId are concatenated into one
                  // batch, in the order legal, correspondence, billing, delivery.
                  string sql = adresseRepository.BuildSqlById("EntId",
                         BellemexTableType.Entreprise, BellemexAdresseType.Juridique);
                  sql += adresseRepository.BuildSqlById("EntId",
                         BellemexTableType.Entreprise, BellemexAdresseType.Correspondance);
                  sql += adresseRepository.BuildSqlById("EntId",
                         BellemexTableType.Entreprise, BellemexAdresseType.Facturation);
                  sql += adresseRepository.BuildSqlById("EntId",
                         BellemexTableType.Entreprise, BellemexAdresseType.Livraison);

                  // The batch runs in a single round trip, and the @EntId parameter is supplied by
                  // the anonymous object built from id.EntId.
                  var adresses = await DB
                     .QueryMultipleAsync(multi =>
                     {
                           dynamic expando = new ExpandoObject();
                           // Result sets are read strictly in the order the SQL fragments were
                           // appended, so reordering either list would put addresses under the
                           // wrong names.
                           expando.AdresseJuridique = multi.ReadSingleOrDefault();
                           expando.AdresseCorrespondance = multi.ReadSingleOrDefault();
                           expando.AdresseFacturation = multi.ReadSingleOrDefault();
                           expando.AdresseLivraison = multi.ReadSingleOrDefault();

                           return expando;
                     }, sql.Flatten(), new { id.EntId }, null, cancellationToken);

                  // Add the postal address within the entreprise object
                  dynamic dynamicAdresses = adresses;
                  // The addresses are copied onto the row itself, which relies on the row object
                  // accepting new members, so that the entity builder finds them alongside the
                  // view columns.
                  dynamicEntreprise.AdresseJuridique = dynamicAdresses.AdresseJuridique;
                  dynamicEntreprise.AdresseCorrespondance = dynamicAdresses.AdresseCorrespondance;
                  dynamicEntreprise.AdresseFacturation = dynamicAdresses.AdresseFacturation;
                  dynamicEntreprise.AdresseLivraison = dynamicAdresses.AdresseLivraison;
            }
            #endregion
      }
}
