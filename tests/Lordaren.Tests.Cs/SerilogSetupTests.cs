/*
 * Tests SerilogFactory and SerilogStartupHelpers through an in-memory sink. A logger from
 * CreateLogger writes to the sinks of the registered default configuration, even after another
 * configuration has been derived from it. Once "DEFAULT" is unregistered, CreateLogger throws.
 * SetupSerilog registers a Serilog.ILogger in the service collection that writes to whatever the
 * caller's callback added.
 */
using GallaTor.Serilog;
using Microsoft.Extensions.Configuration;
using Microsoft.Extensions.DependencyInjection;
using Microsoft.Extensions.Logging;
using Serilog;
using Serilog.Core;
using Serilog.Events;

namespace Lordaren.Tests;

public class SerilogSetupTests
{
	sealed class Collector : ILogEventSink
	{
		public List<string> Messages { get; } = [];

		/// <summary>
		/// RenderMessage fills the template with the event's property values; "Bonjour" has no
		/// properties, so the text comes back unchanged.
		/// </summary>
		public void Emit(LogEvent logEvent) => Messages.Add(logEvent.RenderMessage());
	}

	[Fact]
	public void DefaultLogger_AfterAConfigurationWasDerivedFromIt_WritesToItsSinks()
	{
		var collector = new Collector();
		using var factory = SerilogFactory.Create(SerilogSinks.Debug, LogEventLevel.Information);
		factory.RegisterDefaultConfiguration(new LoggerConfiguration().WriteTo.Sink(collector));
		factory.RegisterFromDefaultConfiguration("EXTRACTION", null);

		factory.CreateLogger("Test").LogInformation("Bonjour");

		Assert.Equal(["Bonjour"], collector.Messages);
	}

	[Fact]
	public void CreateLogger_AfterDefaultWasUnregistered_SaysDefaultIsNotKnown()
	{
		using var factory = SerilogFactory.Create(SerilogSinks.Debug, LogEventLevel.Information);
		factory.UnregisterConfiguration("DEFAULT");

		var error = Assert.Throws<InvalidOperationException>(() => factory.CreateLogger("Test"));

		Assert.Equal("DEFAULT is not a known configuration name", error.Message);
	}

	[Fact]
	public void SetupSerilog_TheRegisteredSerilogWritesWhereTheCallerAdded()
	{
		var collector = new Collector();
		var services = new ServiceCollection();
		using var factory = SerilogFactory.Create(SerilogSinks.Debug, LogEventLevel.Information);

		// The callback ignores its sink and minLevel arguments and adds only the collector, so the
		// collector receives exactly what the registered logger writes.
		SerilogStartupHelpers.SetupSerilog(factory, services, new ConfigurationBuilder().Build(), (configuration, sink, minLevel) => configuration.WriteTo.Sink(collector));

		using var provider = services.BuildServiceProvider();
		provider.GetRequiredService<Serilog.ILogger>().Information("Bonjour");
		Assert.Equal(["Bonjour"], collector.Messages);
	}
}
