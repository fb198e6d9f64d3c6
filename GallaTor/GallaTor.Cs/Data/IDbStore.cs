namespace GallaTor.Data;

/// <summary>Bases connues du programme : leurs workers et leurs noms.</summary>
public interface IDbStore
{
	/// <summary>Nouveau worker sur la base <paramref name="dbId"/>, à libérer par l'appelant.</summary>
	T NewWorker<T>(DBId dbId) where T : DapperDBWorker;

	/// <summary>Nom de la base <paramref name="dbId"/> sur son serveur.</summary>
	string DatabaseName(DBId dbId);
}
