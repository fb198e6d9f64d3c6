namespace GallaTor.Data.Repositories;

/// <summary>Dépôt qui écrit aussi : l'objet du domaine passe en ligne par le mapper, puis la ligne est écrite dans la table.</summary>
public abstract class RootUpdatableRepository<TEntity, TId, TModel, TModelKey> : RootReadOnlyRepository<TEntity, TId, TModel, TModelKey>
	where TEntity : class
{
	protected RootUpdatableRepository(IRepositoryServicesAggregate services, DBId dbId, string tableName) : base(services, dbId, false, tableName)
	{
	}

	/// <summary>Insère la ligne de l'objet, clé comprise ; vrai si une ligne a été écrite.</summary>
	protected Task<bool> InternalInsertWithPkAsync(TEntity entity, CancellationToken cancellationToken) =>
		ExecuteOneAsync(TableMapper.GetInsert(Mapper.Map<TModel>(entity)), cancellationToken);

	/// <summary>Met à jour la ligne de l'objet ; vrai si une ligne a été écrite.</summary>
	protected Task<bool> InternalUpdateAsync(TEntity entity, CancellationToken cancellationToken) =>
		ExecuteOneAsync(TableMapper.GetUpdate(Mapper.Map<TModel>(entity)), cancellationToken);

	/// <summary>Supprime la ligne de l'identifiant ; vrai si une ligne a été supprimée.</summary>
	protected Task<bool> InternalDeleteAsync(TId id, CancellationToken cancellationToken) =>
		ExecuteOneAsync(TableMapper.GetDelete(Mapper.Map<TModelKey>(id)), cancellationToken);

	private async Task<bool> ExecuteOneAsync(SqlQueryInfo query, CancellationToken cancellationToken) =>
		await DB.ExecuteAsync(RewriteSqlTableName(query.SqlText), query.QueryParameters, cancellationToken: cancellationToken) == 1;
}
