using GallaTor.Logging;

namespace GallaTor.Data;

/// <summary>Paramètres de connexion à une base de données, liés depuis la configuration.</summary>
public abstract class DBSettings
{
	/// <summary>Serveur</summary>
	public string? DataSource { get; set; }

	/// <summary>Base de données</summary>
	public string? Database { get; set; }

	/// <summary>Utilisateur</summary>
	[HideInLog]
	public string? Uid { get; set; }

	/// <summary>Mot de passe</summary>
	[HideInLog]
	public string? Pwd { get; set; }
}
