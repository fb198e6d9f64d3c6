namespace GallaTor.Data.Oracle;

/// <summary>Paramètres de connexion à une base Oracle.</summary>
public class OracleDBSettings : DBSettings
{
}
