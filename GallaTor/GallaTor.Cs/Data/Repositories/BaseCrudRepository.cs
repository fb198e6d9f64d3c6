/*
 * Makes public the read, insert, update and delete operations that the root repositories keep
 * protected. Each method forwards its arguments unchanged.
 */
namespace GallaTor.Data.Repositories;

/// <summary>Dépôt qui lit, insère, met à jour et supprime les objets d'une table.</summary>
public abstract class BaseCrudRepository<TEntity, TId, TModel, TModelKey> : RootUpdatableRepository<TEntity, TId, TModel, TModelKey>
	where TEntity : class
{
	protected BaseCrudRepository(IRepositoryServicesAggregate services, DBId dbId, string tableName) : base(services, dbId, tableName)
	{
	}

	public Task<IReadOnlyCollection<TEntity>> GetAllAsync(CancellationToken cancellationToken) => InternalGetAllAsync(cancellationToken);

	/// <summary>
	/// Yields null when no row matches, because the root repository builds no entity from a missing
	/// row.
	/// </summary>
	public Task<TEntity> GetByIdAsync(TId id, CancellationToken cancellationToken) => InternalGetByIdAsync(id, cancellationToken);

	/// <summary>
	/// True only when exactly one row was written.
	/// </summary>
	public Task<bool> InsertAsync(TEntity entity, CancellationToken cancellationToken) => InternalInsertWithPkAsync(entity, cancellationToken);

	public Task<bool> UpdateAsync(TEntity entity, CancellationToken cancellationToken) => InternalUpdateAsync(entity, cancellationToken);

	/// <summary>
	/// False when no row, or more than one row, was deleted.
	/// </summary>
	public Task<bool> DeleteAsync(TId id, CancellationToken cancellationToken) => InternalDeleteAsync(id, cancellationToken);
}
