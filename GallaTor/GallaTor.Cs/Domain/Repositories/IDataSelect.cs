namespace GallaTor.Domain.Repositories;

/// <summary>Lecture d'objets du domaine : tous, ou un seul par son identifiant (null s'il n'existe pas).</summary>
public interface IDataSelect<TEntity, TId>
{
	Task<IReadOnlyCollection<TEntity>> GetAllAsync(CancellationToken cancellationToken);

	Task<TEntity> GetByIdAsync(TId id, CancellationToken cancellationToken);
}
