using Microsoft.Extensions.DependencyInjection;

namespace GallaTor.Data;

/// <summary>Vérifie qu'une base s'ouvre avec le worker <typeparamref name="TWorker"/> et lit sa version.</summary>
public abstract class BaseDapperDBChecker<TWorker> where TWorker : DapperDBWorker
{
	private readonly IServiceProvider _serviceProvider;

	protected BaseDapperDBChecker(IServiceProvider serviceProvider, DBId dbId)
	{
		_serviceProvider = serviceProvider ?? throw new ArgumentNullException(nameof(serviceProvider));
		DbId = dbId ?? throw new ArgumentNullException(nameof(dbId));
	}

	public DBId DbId { get; }

	/// <summary>Explication du dernier échec de CheckDatabase (vide après une réussite).</summary>
	public string LastMessage { get; private set; } = string.Empty;

	/// <summary>Version lue par le dernier CheckDatabase réussi (null si la base n'en porte pas).</summary>
	public DBVersion Version { get; private set; }

	public bool CheckDatabase()
	{
		using TWorker worker = _serviceProvider.GetRequiredService<IDbStore>().NewWorker<TWorker>(DbId);

		Exception failure = worker.TestConnection();
		if (failure != null)
		{
			LastMessage = $"Connexion impossible à la base '{worker.DatabaseName}' : {failure.Message}";
			return false;
		}

		Version = worker.GetDatabaseVersion();
		LastMessage = string.Empty;
		return true;
	}
}
