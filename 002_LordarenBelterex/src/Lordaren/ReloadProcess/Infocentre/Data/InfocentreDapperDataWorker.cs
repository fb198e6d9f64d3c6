/*
 * Adapts the base Sybase Dapper worker to the Infocentre database by passing the connection
 * settings and service provider straight to the base constructor. It adds no post-creation
 * commands, and both property-name lookups throw when called.
 */
using GallaTor.Data.Sybase;
using GallaTor.Data.SqlServer;
using GallaTor.Logging;
using System;
using Dapper;
using GallaTor.Data;

namespace Lordaren.ReloadProcess.Infocentre.Data;

/// <summary>Méthodes d'accès aux données de base pour Lordaren.InfoCentre.</summary>
[System.Diagnostics.DebuggerStepThrough]
public sealed class InfocentreDapperDataWorker : SybaseDapperWorker
{
    /// <summary>Constructeur.</summary>
    /// <param name="settings">Paramètres de connexion.</param>
    public InfocentreDapperDataWorker(SybaseDBSettings settings, IServiceProvider serviceProvider) : base(settings, serviceProvider)
    {
    }

    /// <summary>
    /// Left empty, so nothing is prepared after the database object is created.
    /// </summary>
    protected override void FillCommandsAfterDbCreated() { }
    /// <inheritdoc />
    protected override string FindDatabaseUpdateDatePropertyName()
    {
        // Any base-class call that needs the update-date property name fails here.
        throw new NotImplementedException();
    }
    /// <inheritdoc />
    protected override string FindDatabaseVersionPropertyName()
    {
        throw new NotImplementedException();
    }
}
