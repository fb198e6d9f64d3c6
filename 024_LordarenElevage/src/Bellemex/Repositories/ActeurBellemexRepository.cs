using GallaTor.Data.Repositories;
using Lordaren.Core.Data;
using Lordaren.Elevage.Bellemex.Models;
using Lordaren.Elevage.Bellemex.StrongIds;
using Lordaren.Elevage.Bellemex.Entities;

namespace Lordaren.Elevage.Bellemex.Repositories;
/// <summary>
/// Read-only access to bellemex.ACTOR, adding nothing beyond the base select operations.
/// </summary>
public class ActeurBellemexRepository(IRepositoryServicesAggregate services) : BaseSelectOnlyRepository<ActeurBellemex, ActeurBellemexId, ActorModel, ActorModelKey>(services, LordarenDatabases.Elevage, "bellemex.ACTOR"), IActeurBellemexRepository {
}
