using GallaTor.Data;
using GallaTor.Data.Repositories;
using Lordaren.Core.Data;
using Lordaren.Elevage.Bellemex;
using Lordaren.Elevage.Bellemex.Entities;
using Lordaren.Elevage.Bellemex.Models;
using Lordaren.Elevage.Bellemex.StrongIds;

namespace Lordaren.Elevage.Bellemex.Repositories
{
    public partial class EntrepriseBellemexRepository
        : RootReadOnlyRepository<EntrepriseBellemex, EntrepriseBellemexId, EnterpriseModel, EnterpriseModelKey>,
        IEntrepriseBellemexRepository, IDapperDbTransaction
    {
        #region Public Constructors

        /// <summary>
        /// Binds the repository to the Elevage database and the bellemex.ENTERPRISE table;
        /// RewriteSqlTableName and SqlTableName in the queries rely on this name.
        /// </summary>
        public EntrepriseBellemexRepository(IRepositoryServicesAggregate services)
            : base(services,
                  LordarenDatabases.Elevage,
                  false,
                  "bellemex.ENTERPRISE")
        {
        }

        #endregion Public Constructors
    }
}
