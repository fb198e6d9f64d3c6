using AutoMapper;
using Microsoft.Extensions.Logging;

namespace GallaTor.Data.Repositories;

/// <summary>Services dont tout dépôt a besoin, réunis pour n'en passer qu'un au constructeur.</summary>
public interface IRepositoryServicesAggregate
{
	IServiceProvider ServiceProvider { get; }

	IDbStore DbStore { get; }

	IMapper Mapper { get; }

	ILoggerFactory LoggerFactory { get; }
}
