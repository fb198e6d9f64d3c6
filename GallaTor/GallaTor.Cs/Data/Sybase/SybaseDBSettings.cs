namespace GallaTor.Data.Sybase;

/// <summary>Paramètres de connexion à une base Sybase (Adaptive Server Enterprise).</summary>
public class SybaseDBSettings : DBSettings
{
	/// <summary>Port du serveur.</summary>
	public int Port { get; set; }

	/// <summary>Jeu de caractères de la connexion.</summary>
	public string Charset { get; set; }

	/// <summary>Délai d'ouverture de la connexion (secondes).</summary>
	public int LoginTimeOut { get; set; }

	/// <summary>Page de code de la connexion.</summary>
	public int CodePage { get; set; }
}
