namespace GallaTor.Data.Repositories;

/// <summary>Dépôt en lecture seule d'une table : tous ses objets, ou un seul par son identifiant.</summary>
public abstract class BaseSelectOnlyRepository<TEntity, TId, TModel, TModelKey> : RootReadOnlyRepository<TEntity, TId, TModel, TModelKey>
	where TEntity : class
{
	protected BaseSelectOnlyRepository(IRepositoryServicesAggregate services, DBId dbId, string tableName) : base(services, dbId, false, tableName)
	{
	}

	public Task<IReadOnlyCollection<TEntity>> GetAllAsync(CancellationToken cancellationToken) => InternalGetAllAsync(cancellationToken);

	public Task<TEntity> GetByIdAsync(TId id, CancellationToken cancellationToken) => InternalGetByIdAsync(id, cancellationToken);
}
