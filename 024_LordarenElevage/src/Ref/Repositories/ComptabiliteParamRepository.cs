namespace Lordaren.Elevage.Ref.Repositories
{
    using GallaTor.Data;
    using GallaTor.Data.Repositories;
    using GallaTor.Domain.Repositories;
    using Lordaren.Core.Data;
    using Lordaren.Elevage.Ref.DataModels;
    using Lordaren.Elevage.Ref.Entities;
    using Lordaren.Elevage.Ref.StrongIds;

    /// <summary>
    /// Repository de gestion des paramètres de comptabilités (lait, pm, cmlt, etc...)
    /// </summary>
    public class ComptabiliteParamRepository : BaseCrudWithPkAndUserRepository<ComptabiliteParam, ComptabiliteParamId, ComptabiliteParamEntity, ComptabiliteParamEntityKey>,
        IComptabiliteParamRepository {

        /// <summary>
        /// Utilisé pour l'injection de dépendance.
        /// </summary>
        /// <param name="services">Agrégat de services de repository.</param>
        public ComptabiliteParamRepository(IRepositoryServicesAggregate services)
            : base(services, LordarenDatabases.Elevage, "ref.COMPTABILITE_PARAM") {
        }
    }
}
