namespace GallaTor.Data.PostgreSql;

/// <summary>Paramètres de connexion à une base PostgreSQL.</summary>
public class PostgreSqlDBSettings : DBSettings
{
	/// <summary>Port du serveur</summary>
	public int Port { get; set; }
}
