/*
 * Sets up a SQL Server Dapper worker with the fixed French_CI_AS collation and a command timeout.
 * It also gives the base class the two property names it uses for the database version and update
 * date.
 */
using System;
using System.Diagnostics;
using GallaTor.Data.SqlServer;

namespace Lordaren.InterServices.Data;

[DebuggerStepThrough]
public sealed class InterServicesDapperDataWorker : SqlServerDapperWorker
{
    /// <summary>
    /// Same as the other constructor, but passes 30 where that one passes the caller's timeOut.
    /// </summary>
    public InterServicesDapperDataWorker(SqlServerConnectionString cnx, IServiceProvider serviceProvider) : base(cnx, serviceProvider, 30, string.Empty, "French_CI_AS")
    {
    }

    public InterServicesDapperDataWorker(SqlServerConnectionString cnx, IServiceProvider serviceProvider, int timeOut) : base(cnx, serviceProvider, timeOut, string.Empty, "French_CI_AS")
    {
    }

    protected override void FillCommandsAfterDbCreated()
    {
    }

    /// <summary>
    /// Both names are fixed literals, so renaming the stored properties means editing these
    /// strings.
    /// </summary>
    protected override string FindDatabaseVersionPropertyName()
    {
        return "DB_Version";
    }

    protected override string FindDatabaseUpdateDatePropertyName()
    {
        return "DtMaj_Version";
    }
}
