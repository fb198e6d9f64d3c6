namespace GallaTor.Data.Repositories;

/// <summary>Dépôt complet d'une table dont les lignes gardent l'utilisateur et la date de création et de modification.</summary>
public abstract class BaseCrudWithUserRepository<TEntity, TId, TModel, TModelKey> : BaseCrudRepository<TEntity, TId, TModel, TModelKey>
	where TEntity : class
{
	protected BaseCrudWithUserRepository(IRepositoryServicesAggregate services, DBId dbId, string tableName) : base(services, dbId, tableName)
	{
	}
}
