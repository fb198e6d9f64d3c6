namespace GallaTor.Data;

/// <summary>Chaîne de connexion à une base, avec le nom de la base visée.</summary>
public abstract class DBConnectionString
{
	protected DBConnectionString(string value, string databaseName)
	{
		Value = value;
		DatabaseName = databaseName;
	}

	public string Value { get; }

	public string DatabaseName { get; }
}
