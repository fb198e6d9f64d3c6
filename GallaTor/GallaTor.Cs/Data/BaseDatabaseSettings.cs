namespace GallaTor.Data;

/// <summary>Paramètres des bases de données d'une application, rangés sous l'identifiant de chaque base.</summary>
public abstract class BaseDatabaseSettings
{
	private readonly Dictionary<DBId, DBSettings> _settings = new Dictionary<DBId, DBSettings>();

	/// <summary>Paramètres rangés sous l'identifiant, null s'il n'y en a pas.</summary>
	protected DBSettings InnerGetSettings(DBId dbId)
	{
		_settings.TryGetValue(dbId, out DBSettings settings);
		return settings;
	}

	protected void InnerStoreSettings(DBId dbId, DBSettings settings)
	{
		_settings[dbId] = settings;
	}
}
