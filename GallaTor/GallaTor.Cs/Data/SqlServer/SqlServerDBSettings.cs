namespace GallaTor.Data.SqlServer;

/// <summary>Paramètres de connexion à une base SQL Server.</summary>
public class SqlServerDBSettings : DBSettings
{
}
