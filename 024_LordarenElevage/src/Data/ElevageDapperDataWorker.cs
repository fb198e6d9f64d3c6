using GallaTor.Data;
using GallaTor.Data.SqlServer;
using System;

namespace Lordaren.Elevage.Data;

/// <summary>
/// Worker d'accès aux données pour l'application
/// </summary>
[System.Diagnostics.DebuggerStepThrough]
public sealed class ElevageDapperDataWorker : SqlServerDapperWorker
{
    /// <inheritdoc cref="BaseDapperDataWorker{TDbProviderFactory, TDbConnectionStringBuilder}(TDbConnectionStringBuilder, IServiceProvider)"/>
    public ElevageDapperDataWorker(SqlServerConnectionString cnx, IServiceProvider serviceProvider)
        : base(cnx, serviceProvider, 30, string.Empty, "French_CI_AS")
    { }

    /// <inheritdoc cref="BaseDapperDataWorker{TDbProviderFactory, TDbConnectionStringBuilder}(TDbConnectionStringBuilder, IServiceProvider, int, string)"/>
    public ElevageDapperDataWorker(SqlServerConnectionString cnx, IServiceProvider serviceProvider, int timeOut)
        : base(cnx, serviceProvider, timeOut, string.Empty, "French_CI_AS")
    { }

    /// <inheritdoc cref="BaseSqlServerDapperWorker{TDapperDataWorker}.FillCommandsAfterDbCreated()"/>
    protected override void FillCommandsAfterDbCreated()
    {
    }

    /// <summary>
    /// Recherche le nom de la propriété de gestion de la version de la base de données.
    /// </summary>
    /// <returns>Le nom de la propriété.</returns>
    protected override string FindDatabaseVersionPropertyName()
    {
        // This property name and DtMaj_Version must match the database's version properties, or
        // version and update-date lookups will not find them.
        return "DB_VERSION";
    }

    /// <summary>
    /// Recherche le nom de la propriété de gestion de la date de mise à jour de la base de données.
    /// </summary>
    /// <returns>Le nom de la propriété.</returns>
    protected override string FindDatabaseUpdateDatePropertyName()
    {
        return "DtMaj_Version";
    }
}
