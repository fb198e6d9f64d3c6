using System.Data;
using System.Data.Common;
using Dapper;
using Microsoft.Extensions.DependencyInjection;
using Microsoft.Extensions.Logging;

namespace GallaTor.Data;

/// <summary>
/// Accès à une base par Dapper, sur une connexion que le worker garde jusqu'à sa libération. Hors transaction, Dapper
/// ouvre et referme la connexion à chaque commande ; une transaction la garde ouverte jusqu'à sa fin. Les
/// BeginTransaction imbriqués rendent des identifiants rattachés à la première transaction (comme DBWorker), et toute
/// commande sans transaction passe dans celle du worker.
/// </summary>
public abstract class DapperDBWorker : IDisposable
{
	private readonly string _connectionString;
	private readonly DbConnection _connection;
	private readonly List<Guid> _transactionIds = new List<Guid>();
	private DbTransaction _transaction;
	private ILogger _logger;
	private LogLevel _sqlLogLevel = LogLevel.Debug;

	static DapperDBWorker()
	{
		SqlMapper.AddTypeHandler(new DateOnlyTypeHandler());
	}

	protected DapperDBWorker(string connectionString, string databaseName, string schema, IServiceProvider serviceProvider)
	{
		DatabaseName = databaseName;
		Schema = schema;
		ServiceProvider = serviceProvider;
		_connectionString = connectionString;
		_connection = CreateConnection(connectionString);
		_logger = serviceProvider?.GetService<ILoggerFactory>()?.CreateLogger(GetType());
		FillCommandsAfterDbCreated();
	}

	public string DatabaseName { get; }

	public string Schema { get; }

	/// <summary>Délai (secondes) des commandes qui n'en donnent pas.</summary>
	public int CommandTimeout { get; protected set; } = 30;

	protected IServiceProvider ServiceProvider { get; }

	/// <summary>Transaction en cours du worker, null s'il n'y en a pas.</summary>
	public IDbTransaction Transaction => _transaction;

	public bool IsTransactionRunning => _transaction != null;

	protected abstract DbConnection CreateConnection(string connectionString);

	/// <summary>Prépare ce que le worker doit avoir une fois sa connexion créée.</summary>
	protected abstract void FillCommandsAfterDbCreated();

	/// <summary>Nom de la propriété de la base qui porte son numéro de version.</summary>
	protected abstract string FindDatabaseVersionPropertyName();

	/// <summary>Nom de la propriété de la base qui porte la date de sa dernière mise à jour.</summary>
	protected abstract string FindDatabaseUpdateDatePropertyName();

	/// <summary>Version de la base ; null quand le moteur n'en porte pas.</summary>
	public virtual DBVersion GetDatabaseVersion() => null;

	/// <summary>Journal des commandes SQL (à la place de celui du worker).</summary>
	public void AttachLogger(ILogger logger) => _logger = logger;

	/// <summary>Niveau auquel le texte des commandes est journalisé (None : pas du tout).</summary>
	public void SetSqlLogLevel(LogLevel logLevel) => _sqlLogLevel = logLevel;

	/// <summary>Ouvre puis referme une connexion. Rend l'exception du client en cas d'échec, null sinon.</summary>
	public Exception TestConnection()
	{
		try
		{
			using DbConnection connection = CreateConnection(_connectionString);
			connection.Open();
			return null;
		}
		catch (Exception ex)
		{
			return ex;
		}
	}

	#region Transactions

	/// <summary>
	/// Ouvre la transaction du worker, ou, si elle est déjà ouverte, rend un nouvel identifiant rattaché à celle-ci (le
	/// niveau d'isolation est alors celui de la première).
	/// </summary>
	public Guid BeginTransaction(IsolationLevel isolationLevel)
	{
		if (_transaction == null)
		{
			_connection.Open();
			try
			{
				_transaction = _connection.BeginTransaction(isolationLevel);
			}
			catch
			{
				_connection.Close();
				throw;
			}
		}

		Guid id = Guid.NewGuid();
		_transactionIds.Add(id);
		return id;
	}

	/// <summary>Valide la transaction quand l'identifiant est le dernier ouvert ; false s'il n'est plus ouvert.</summary>
	public bool CommitTransaction(Guid transactionId)
	{
		if (!_transactionIds.Remove(transactionId)) return false;

		if (_transactionIds.Count == 0)
		{
			try
			{
				_transaction.Commit();
			}
			finally
			{
				CloseTransaction();
			}
		}
		return true;
	}

	/// <summary>Annule toute la transaction, niveaux imbriqués compris ; false si l'identifiant n'est pas ouvert.</summary>
	public bool RollbackTransaction(Guid transactionId)
	{
		if (!_transactionIds.Contains(transactionId)) return false;

		RollbackAndClose();
		return true;
	}

	private void RollbackAndClose()
	{
		_transactionIds.Clear();
		try
		{
			_transaction.Rollback();
		}
		finally
		{
			CloseTransaction();
		}
	}

	private void CloseTransaction()
	{
		_transaction?.Dispose();
		_transaction = null;
		_connection.Close();
	}

	#endregion

	#region Commandes

	public int Execute(CommandDefinition command) => _connection.Execute(Prepare(command));

	/// <summary>Le lecteur rendu garde la connexion ouverte jusqu'à sa fermeture.</summary>
	public IDataReader ExecuteReader(CommandDefinition command) => _connection.ExecuteReader(Prepare(command));

	public Task<int> ExecuteAsync(string sql, object param = null, IDbTransaction transaction = null, CancellationToken cancellationToken = default, CommandType? commandType = null) =>
		_connection.ExecuteAsync(Define(sql, param, transaction, commandType, cancellationToken));

	public Task<T> ExecuteScalarAsync<T>(string sql, object param = null, IDbTransaction transaction = null, CancellationToken cancellationToken = default, CommandType? commandType = null) =>
		_connection.ExecuteScalarAsync<T>(Define(sql, param, transaction, commandType, cancellationToken));

	public Task<IEnumerable<dynamic>> QueryAsync(string sql, object param = null, IDbTransaction transaction = null, CancellationToken cancellationToken = default) =>
		_connection.QueryAsync(Define(sql, param, transaction, null, cancellationToken));

	public Task<IEnumerable<T>> QueryAsync<T>(string sql, object param = null, IDbTransaction transaction = null, CancellationToken cancellationToken = default) =>
		_connection.QueryAsync<T>(Define(sql, param, transaction, null, cancellationToken));

	public Task<dynamic> QuerySingleOrDefaultAsync(string sql, object param = null, IDbTransaction transaction = null, CancellationToken cancellationToken = default) =>
		_connection.QuerySingleOrDefaultAsync(Define(sql, param, transaction, null, cancellationToken));

	public Task<T> QuerySingleOrDefaultAsync<T>(string sql, object param = null, IDbTransaction transaction = null, CancellationToken cancellationToken = default) =>
		_connection.QuerySingleOrDefaultAsync<T>(Define(sql, param, transaction, null, cancellationToken));

	public Task<T> QueryFirstOrDefaultAsync<T>(string sql, object param = null, IDbTransaction transaction = null, CancellationToken cancellationToken = default) =>
		_connection.QueryFirstOrDefaultAsync<T>(Define(sql, param, transaction, null, cancellationToken));

	/// <summary>Exécute un lot de requêtes et rend ce que <paramref name="read"/> tire de ses résultats, lus dans l'ordre.</summary>
	public async Task<T> QueryMultipleAsync<T>(Func<SqlMapper.GridReader, T> read, string sql, object param = null, IDbTransaction transaction = null, CancellationToken cancellationToken = default)
	{
		using SqlMapper.GridReader grid = await _connection.QueryMultipleAsync(Define(sql, param, transaction, null, cancellationToken));
		return read(grid);
	}

	private CommandDefinition Define(string sql, object param, IDbTransaction transaction, CommandType? commandType, CancellationToken cancellationToken) =>
		Prepare(new CommandDefinition(sql, param, transaction, null, commandType, CommandFlags.Buffered, cancellationToken));

	/// <summary>Journalise la commande et la fait passer dans la transaction du worker quand elle n'en a pas.</summary>
	private CommandDefinition Prepare(CommandDefinition command)
	{
		_logger?.Log(_sqlLogLevel, "{Sql}", command.CommandText);
		return new CommandDefinition(command.CommandText, command.Parameters, command.Transaction ?? _transaction, command.CommandTimeout ?? CommandTimeout,
									 command.CommandType, command.Flags, command.CancellationToken);
	}

	#endregion

	public void Dispose()
	{
		Dispose(true);
		GC.SuppressFinalize(this);
	}

	/// <summary>Une transaction encore ouverte est annulée.</summary>
	protected virtual void Dispose(bool disposing)
	{
		if (!disposing) return;

		if (_transaction != null) RollbackAndClose();
		_connection.Dispose();
	}
}
