using System.Data;
using System.Reflection;
using AutoMapper;
using Microsoft.Extensions.Logging;

namespace GallaTor.Data.Repositories;

/// <summary>
/// Dépôt d'objets du domaine <typeparamref name="TEntity"/> (identifiés par <typeparamref name="TId"/>) lus dans une
/// table ou une vue dont les lignes sont des <typeparamref name="TModel"/> (clé <typeparamref name="TModelKey"/>). Un
/// objet du domaine se construit à partir d'une ligne par son constructeur à un paramètre ; les identifiants et les
/// objets à écrire passent en lignes par les profils du mapper.
/// </summary>
public abstract class RootReadOnlyRepository<TEntity, TId, TModel, TModelKey> : IDapperDbTransaction, IDisposable
	where TEntity : class
{
	private readonly string _tableName;
	private readonly bool _qualifiedTableName;
	private DapperDBWorker _worker;
	private DapperDBWorker _externalWorker;
	private ILogger _logger;

	/// <param name="qualifiedTableName">Vrai pour nommer la table avec sa base (requêtes d'une base à l'autre).</param>
	protected RootReadOnlyRepository(IRepositoryServicesAggregate services, DBId dbId, bool qualifiedTableName, string tableName)
	{
		Services = services ?? throw new ArgumentNullException(nameof(services));
		DbId = dbId ?? throw new ArgumentNullException(nameof(dbId));
		_qualifiedTableName = qualifiedTableName;
		_tableName = tableName;
		TableMapper = new TableMapper<TModel, TModelKey>(tableName);
	}

	protected IRepositoryServicesAggregate Services { get; }

	protected DBId DbId { get; }

	protected IServiceProvider ServiceProvider => Services.ServiceProvider;

	protected IMapper Mapper => Services.Mapper;

	protected ILogger Logger => _logger ??= Services.LoggerFactory.CreateLogger(GetType());

	protected TableMapper<TModel, TModelKey> TableMapper { get; }

	/// <summary>Worker des commandes : celui d'une transaction extérieure rejointe, sinon celui du dépôt.</summary>
	protected DapperDBWorker DB => _externalWorker ?? (_worker ??= Services.DbStore.NewWorker<DapperDBWorker>(DbId));

	/// <summary>Nom de la table tel que les requêtes l'emploient.</summary>
	protected string SqlTableName => _qualifiedTableName ? BuildDbObjectName(_tableName) : _tableName;

	/// <summary>Nom d'un objet (table, vue, procédure) de la base du dépôt, précédé du nom de la base.</summary>
	protected string BuildDbObjectName(string objectName) => $"[{Services.DbStore.DatabaseName(DbId)}].{objectName}";

	/// <summary>Met <see cref="SqlTableName"/> à la place du nom de la table dans une requête du <see cref="TableMapper"/>.</summary>
	protected string RewriteSqlTableName(string sql) => _qualifiedTableName ? sql.Replace(_tableName, SqlTableName) : sql;

	#region Construction des objets du domaine

	/// <summary>Objet du domaine de la ligne <paramref name="row"/> ; null pour une ligne absente.</summary>
	protected TEntity BuildEntity(object row)
	{
		if (row is null) return null;

		return (TEntity)Activator.CreateInstance(typeof(TEntity), BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic, null, new[] { row }, null);
	}

	protected List<TEntity> BuildEntities(IEnumerable<object> rows) => rows?.Select(BuildEntity).ToList() ?? new List<TEntity>();

	protected IReadOnlyCollection<TEntity> BuildDataModels(IEnumerable<TModel> rows) => BuildEntities(rows?.Cast<object>()).AsReadOnly();

	#endregion

	#region Lecture

	protected async Task<IReadOnlyCollection<TEntity>> InternalGetAllAsync(CancellationToken cancellationToken)
	{
		SqlQueryInfo query = TableMapper.GetSelectAll();
		IEnumerable<TModel> rows = await DB.QueryAsync<TModel>(RewriteSqlTableName(query.SqlText), query.QueryParameters, cancellationToken: cancellationToken);
		return BuildDataModels(rows);
	}

	protected async Task<TEntity> InternalGetByIdAsync(TId id, CancellationToken cancellationToken)
	{
		SqlQueryInfo query = TableMapper.GetSelectById(Mapper.Map<TModelKey>(id));
		TModel row = await DB.QuerySingleOrDefaultAsync<TModel>(RewriteSqlTableName(query.SqlText), query.QueryParameters, cancellationToken: cancellationToken);
		return BuildEntity(row);
	}

	#endregion

	#region Transactions

	protected Guid BeginTransaction() => DB.BeginTransaction(IsolationLevel.ReadCommitted);

	protected bool CommitTransaction(Guid transactionId) => DB.CommitTransaction(transactionId);

	protected bool RollbackTransaction(Guid transactionId) => DB.RollbackTransaction(transactionId);

	public void JoinExternalTransaction(DapperDBWorker worker) => _externalWorker = worker ?? throw new ArgumentNullException(nameof(worker));

	public bool HasExternalTransactionRunning => _externalWorker?.IsTransactionRunning == true;

	public void DetachExternalTransaction() => _externalWorker = null;

	#endregion

	/// <summary>Libère le worker du dépôt (pas celui d'une transaction extérieure).</summary>
	public void Dispose()
	{
		_worker?.Dispose();
		_worker = null;
		GC.SuppressFinalize(this);
	}
}
