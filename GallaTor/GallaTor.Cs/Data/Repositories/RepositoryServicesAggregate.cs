/*
 * Resolves every service a repository needs from the container once, at construction. A missing
 * registration therefore throws here rather than on first repository use.
 */
using AutoMapper;
using Microsoft.Extensions.DependencyInjection;
using Microsoft.Extensions.Logging;

namespace GallaTor.Data.Repositories;

/// <summary>Services des dépôts, pris dans le conteneur du programme.</summary>
public sealed class RepositoryServicesAggregate : IRepositoryServicesAggregate
{
	public RepositoryServicesAggregate(IServiceProvider serviceProvider)
	{
		// A null provider throws before any service is resolved.
		ServiceProvider = serviceProvider ?? throw new ArgumentNullException(nameof(serviceProvider));
		DbStore = serviceProvider.GetRequiredService<IDbStore>();
		Mapper = serviceProvider.GetRequiredService<IMapper>();
		LoggerFactory = serviceProvider.GetRequiredService<ILoggerFactory>();
	}

	public IServiceProvider ServiceProvider { get; }

	public IDbStore DbStore { get; }

	public IMapper Mapper { get; }

	public ILoggerFactory LoggerFactory { get; }
}
