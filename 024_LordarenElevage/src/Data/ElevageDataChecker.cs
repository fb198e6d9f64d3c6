using GallaTor.Data;
using Lordaren.Core.Data;
using System;

namespace Lordaren.Elevage.Data;

/// <summary>
/// Petite classe qui nous permet de savoir si la base de données peut être récupérée
/// avec la worker
/// </summary>
public class ElevageDataChecker : BaseDapperDBChecker<ElevageDapperDataWorker>
{
    /// <inheritdoc cref="BaseDapperDBChecker{TSqlServerWorker}.BaseDapperDBChecker(IServiceProvider, LordarenDatabases)"/>
    public ElevageDataChecker(IServiceProvider serviceProvider)
        : base(serviceProvider, LordarenDatabases.Elevage)
    { }
}
