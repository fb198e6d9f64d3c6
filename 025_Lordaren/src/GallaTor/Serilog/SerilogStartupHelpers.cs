/*
 * Sets up Serilog at startup. It logs progress through the given factory, sends Serilog's internal
 * errors to the console, reads the minimum level from configuration, and registers both Serilog
 * and a new SerilogFactory in the service collection.
 */
using GallaTor.Core;
using Microsoft.Extensions.Configuration;
using Microsoft.Extensions.DependencyInjection;
using Microsoft.Extensions.Logging;
using Serilog;
using CorE = Microsoft.Extensions;
using SeriL = Serilog.Events;

namespace GallaTor.Serilog;

public static class SerilogStartupHelpers
{
	public static void SetupSerilog
	(
		SerilogFactory loggerFactory
		, CorE.DependencyInjection.IServiceCollection services
		, CorE.Configuration.IConfigurationRoot config
		, Action<LoggerConfiguration, SerilogSinks, SeriL.LogEventLevel> additionnalLoggerConfiguration
	)
	{
		ArgumentNullException.ThrowIfNull(loggerFactory, nameof(loggerFactory));

		var logger = loggerFactory.CreateLogger(nameof(SetupSerilog));

		logger.LogInformation("Begin setting up Logger (SeriLog)");

		var halfLineUp = new string('=', 60);

		var fullLineDown = new string('=', 137);

		global::Serilog.Debugging.SelfLog.Enable(msg =>
		{
			Console.WriteLine($"{halfLineUp} [SERILOG ERROR] {halfLineUp}\n{msg}\n{fullLineDown}");
		});
		// A missing key yields the enum default, Verbose. The level only reaches the callback and
		// SerilogFactory.Create, because logConfig below stays at Verbose.
		SeriL.LogEventLevel minLevel =
			config.GetValue<SeriL.LogEventLevel>("Serilog:MinimumLevel");

		logger.LogInformation("Logger : Configure Serilog (Minimum Level : {minLevel})", minLevel);

		logger.LogInformation("Logger : Register LoggerFactory in dependency injection container.");

		var logConfig = new global::Serilog.LoggerConfiguration().MinimumLevel.Verbose()
		.MinimumLevel.Override("Microsoft", SeriL.LogEventLevel.Warning)
		.MinimumLevel.Override("System", SeriL.LogEventLevel.Warning);

		var sink = SerilogSinks.Console;

		additionnalLoggerConfiguration(logConfig, sink, minLevel);

		SerilogFactory factory = SerilogFactory.Create(sink, minLevel);

		// This replaces the Console configuration that Create just registered as DEFAULT. No
		// logger has been built from that configuration yet, so nothing is disposed.
		factory.RegisterDefaultConfiguration(logConfig);

		// A separate configuration receives the same overrides and the same callback, so the
		// callback runs twice and must cope with that.
		services.AddSerilog(lc =>
		{
			lc.MinimumLevel.Verbose()
			.MinimumLevel.Override("Microsoft", SeriL.LogEventLevel.Warning)
			.MinimumLevel.Override("System", SeriL.LogEventLevel.Warning);

			additionnalLoggerConfiguration(lc, sink, minLevel);
		});

		services.AddSingleton<CorE.Logging.ILoggerFactory>(factory);

		logger.LogInformation("Finished setting up Logger");
	}
}
