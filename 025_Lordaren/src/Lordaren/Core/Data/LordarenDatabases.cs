/*
 * Declares the identifiers of the databases the application uses, each pairing an engine type with
 * a name key. DatabaseSettings hands these identifiers to its base store to read and write the
 * matching settings, so the engine type here must agree with the settings class that
 * DatabaseSettings casts to.
 */
using GallaTor.Data;
using GallaTor.Data.Common;

namespace Lordaren.Core.Data;

public static class LordarenDatabases
{
    /// <summary>
    /// The private setters let only this class replace an identifier, and in this class each
    /// identifier is set once by its initializer.
    /// </summary>
    public static DBId EdeOld { get; private set; } = new(DatabaseTypeEnum.SqlServer, "EDE_OLD");

    public static DBId InterServicesOld { get; private set; } = new(DatabaseTypeEnum.SqlServer, "INTER_SERVICES_OLD");

    public static DBId Elevage { get; private set; } = new(DatabaseTypeEnum.SqlServer, "ELEVAGE");

    public static DBId InfraElevage { get; private set; } = new(DatabaseTypeEnum.SqlServer, "INFRA_ELEV");

    public static DBId BelterexIpg { get; private set; } = new(DatabaseTypeEnum.SqlServer, "BELTEREX_IPG");

    public static DBId BelterexIpg2 { get; private set; } = new(DatabaseTypeEnum.SqlServer, "BELTEREX_IPG2");

    public static DBId BelterexCpb { get; private set; } = new(DatabaseTypeEnum.SqlServer, "BELTEREX_CPB");

    public static DBId BelterexPerf { get; private set; } = new(DatabaseTypeEnum.SqlServer, "BELTEREX_PERF");

    public static DBId EdeNew { get; private set; } = new(DatabaseTypeEnum.SqlServer, "EDE_NEW");

    public static DBId InterServicesNew { get; private set; } = new(DatabaseTypeEnum.SqlServer, "INTER_SERVICES_NEW");

    /// <summary>
    /// InterServices, EdeSchemaPasBelterex and EdeSchemaBelterex have no typed property in
    /// DatabaseSettings.
    /// </summary>
    public static DBId InterServices { get; private set; } = new(DatabaseTypeEnum.SqlServer, "INTER_SERVICES");

    public static DBId EdeSchemaPasBelterex { get; private set; } = new(DatabaseTypeEnum.SqlServer, "EDE");

    public static DBId EdeSchemaBelterex { get; private set; } = new(DatabaseTypeEnum.SqlServer, "EDE_BELTEREX");

    /// <summary>
    /// The only PostgreSQL entry; its settings property is named Bellemex, not BellemexProd.
    /// </summary>
    public static DBId BellemexProd { get; private set; } = new(DatabaseTypeEnum.Postgres, "BELLEMEX_PROD");

    /// <summary>
    /// MuseCaia is the only Oracle entry, read back in DatabaseSettings as OracleDBSettings.
    /// </summary>
    public static DBId MuseCaia { get; private set; } = new(DatabaseTypeEnum.Oracle, "MUSE_CAIA");
}
