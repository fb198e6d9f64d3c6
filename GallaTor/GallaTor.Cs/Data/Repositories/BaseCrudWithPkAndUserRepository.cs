namespace GallaTor.Data.Repositories;

/// <summary>Dépôt complet d'une table à clé numérique, dont les lignes gardent l'utilisateur et la date de création et de modification.</summary>
public abstract class BaseCrudWithPkAndUserRepository<TEntity, TId, TModel, TModelKey> : BaseCrudWithUserRepository<TEntity, TId, TModel, TModelKey>
	where TEntity : class
{
	protected BaseCrudWithPkAndUserRepository(IRepositoryServicesAggregate services, DBId dbId, string tableName) : base(services, dbId, tableName)
	{
	}
}
