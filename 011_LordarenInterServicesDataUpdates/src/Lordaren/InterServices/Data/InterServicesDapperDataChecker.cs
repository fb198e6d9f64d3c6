/*
 * Ties the generic Dapper database checker to the InterServicesDapperDataWorker type and the
 * InterServicesNew database entry.
 */
using System;
using Lordaren.Core.Data;
using GallaTor.Data;

namespace Lordaren.InterServices.Data;

public class InterServicesDapperDataChecker(IServiceProvider serviceProvider) : BaseDapperDBChecker<InterServicesDapperDataWorker>(serviceProvider, LordarenDatabases.InterServicesNew)
{
}
