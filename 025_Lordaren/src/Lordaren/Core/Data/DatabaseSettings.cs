/*
 * Exposes typed connection settings for each application database over the generic store of the
 * base class. Every getter fetches the entry for a LordarenDatabases identifier and casts it to
 * the engine-specific settings type, and every setter stores the value under that same identifier.
 * A property's getter and setter therefore always share one entry. SQL Server, PostgreSQL and
 * Oracle settings sit side by side, and the two legacy entries are kept but marked obsolete.
 */
using GallaTor.Data;
using GallaTor.Data.Oracle;
using GallaTor.Data.PostgreSql;
using GallaTor.Data.SqlServer;

namespace Lordaren.Core.Data;

/// <summary>
/// Each property reads and writes the base store under one identifier from LordarenDatabases, so
/// the property name itself does not pick the entry.
/// </summary>
public class DatabaseSettings : BaseDatabaseSettings
{
    public SqlServerDBSettings EdeNew
    {
        // The cast must match the engine type given in LordarenDatabases; settings stored for
        // EdeNew under another type would make this cast throw InvalidCastException.
        get { return (SqlServerDBSettings)InnerGetSettings(LordarenDatabases.EdeNew); }
        // The setter writes under the same identifier the getter reads; when adding or renaming a
        // property, keep both keys identical or a stored value will not be read back.
        set { InnerStoreSettings(LordarenDatabases.EdeNew, value); }
    }

    public SqlServerDBSettings InterServicesNew
    {
        get { return (SqlServerDBSettings)InnerGetSettings(LordarenDatabases.InterServicesNew); }
        set { InnerStoreSettings(LordarenDatabases.InterServicesNew, value); }
    }

    public SqlServerDBSettings Elevage
    {
        get { return (SqlServerDBSettings)InnerGetSettings(LordarenDatabases.Elevage); }
        set { InnerStoreSettings(LordarenDatabases.Elevage, value); }
    }

    public SqlServerDBSettings InfraElevage
    {
        get { return (SqlServerDBSettings)InnerGetSettings(LordarenDatabases.InfraElevage); }
        set { InnerStoreSettings(LordarenDatabases.InfraElevage, value); }
    }

    public SqlServerDBSettings BelterexIpg
    {
        get { return (SqlServerDBSettings)InnerGetSettings(LordarenDatabases.BelterexIpg); }
        set { InnerStoreSettings(LordarenDatabases.BelterexIpg, value); }
    }

    public SqlServerDBSettings BelterexIpg2
    {
        get { return (SqlServerDBSettings)InnerGetSettings(LordarenDatabases.BelterexIpg2); }
        set { InnerStoreSettings(LordarenDatabases.BelterexIpg2, value); }
    }

    public SqlServerDBSettings BelterexCpb
    {
        get { return (SqlServerDBSettings)InnerGetSettings(LordarenDatabases.BelterexCpb); }
        set { InnerStoreSettings(LordarenDatabases.BelterexCpb, value); }
    }

    public SqlServerDBSettings BelterexPerf
    {
        get { return (SqlServerDBSettings)InnerGetSettings(LordarenDatabases.BelterexPerf); }
        set { InnerStoreSettings(LordarenDatabases.BelterexPerf, value); }
    }
    
    public PostgreSqlDBSettings Bellemex
    {
        // Reads the BellemexProd entry, so configuration bound to Bellemex lands under BellemexProd.
        get { return (PostgreSqlDBSettings)InnerGetSettings(LordarenDatabases.BellemexProd); }
        set { InnerStoreSettings(LordarenDatabases.BellemexProd, value); }
    }
    
    /// <summary>
    /// Oracle entry: the getter expects OracleDBSettings, which matches the Oracle engine type
    /// MuseCaia declares in LordarenDatabases.
    /// </summary>
    public OracleDBSettings MuseCaia
    {
        get { return (OracleDBSettings)InnerGetSettings(LordarenDatabases.MuseCaia); }
        set { InnerStoreSettings(LordarenDatabases.MuseCaia, value); }
    }
    
    /// <summary>
    /// Obsolete makes every use of this property raise a compiler warning; reading and writing
    /// still work unchanged.
    /// </summary>
    [Obsolete("Ancienne base INTER_SERVICES qui va être supprimée dans une prochaine version")]
    public SqlServerDBSettings InterServicesOld
    {
        get { return (SqlServerDBSettings)InnerGetSettings(LordarenDatabases.InterServicesOld); }
        set { InnerStoreSettings(LordarenDatabases.InterServicesOld, value); }
    }

    [Obsolete("Ancienne base EDE qui va être supprimée dans une prochaine version")]
    public SqlServerDBSettings EdeOld
    {
        get { return (SqlServerDBSettings)InnerGetSettings(LordarenDatabases.EdeOld); }
        set { InnerStoreSettings(LordarenDatabases.EdeOld, value); }
    }
}
