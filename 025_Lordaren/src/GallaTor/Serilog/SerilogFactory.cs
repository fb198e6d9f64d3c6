/*
 * Implements ILoggerFactory on top of Serilog by keeping named LoggerConfiguration entries and,
 * for each name, a lazily built Serilog logger with its SerilogLoggerFactory. The constructor
 * registers a DEFAULT configuration and makes it current, and SetCurrentConfigurationTo chooses
 * which name CreateLogger uses. Registering over an existing name, or unregistering it, disposes
 * and drops its cached logger and factory, so the next CreateLogger builds them again. Derived
 * configurations forward every event into a base logger, and Dispose releases everything that is
 * cached.
 */
using GallaTor.Extensions;
using Microsoft.Extensions.Logging;
using Serilog;
using Serilog.Events;
using Serilog.Extensions.Logging;

namespace GallaTor.Serilog;

public sealed class SerilogFactory : ILoggerFactory
{
	const string _defaultConfigName = "DEFAULT";

	Dictionary<string, LoggerConfiguration> _configs;


	/// <summary>
	/// Built loggers keyed by configuration name. A key here always has a matching key in
	/// _factories, since both are added and removed together.
	/// </summary>
	Dictionary<string, global::Serilog.Core.Logger> _loggers;

	Dictionary<string, SerilogLoggerFactory> _factories;

	string _currentConfigName;

	private SerilogFactory(SerilogSinks sink, LogEventLevel logLevel)
	{
		_configs = new Dictionary<string, LoggerConfiguration>();
		_loggers = new Dictionary<string, global::Serilog.Core.Logger>();
		_factories = new Dictionary<string, SerilogLoggerFactory>();

		var config = new LoggerConfiguration().MinimumLevel.Is(logLevel);

		switch (sink)
		{
			case SerilogSinks.Console:

				// The sink itself passes Verbose and above, so filtering is done by the
				// configuration's MinimumLevel. Sink values other than Console and Debug leave the
				// configuration without a sink.
				config.WriteTo.Console(LogEventLevel.Verbose, outputTemplate: "[{Timestamp:yyyy-MM-dd HH:mm:ss} {Level:u3}] {Message:lj}{NewLine}{Exception}");

				break;

			case SerilogSinks.Debug:

				config.WriteTo.Debug(LogEventLevel.Verbose, outputTemplate: "[{Timestamp:yyyy-MM-dd HH:mm:ss} {Level:u3}] {Message:lj}{NewLine}{Exception}");

				break;
		}

		RegisterDefaultConfiguration(config);

		_currentConfigName = _defaultConfigName;
	}

	public string CurrentConfigName => _currentConfigName;

	public static SerilogFactory Create(SerilogSinks sink, LogEventLevel logLevel)
	{
		return new SerilogFactory(sink, logLevel);
	}

	public void SetCurrentConfigurationTo(string configName)
	{
		if (!_configs.ContainsKey(configName))
			throw new InvalidOperationException(CB_Serilog.SerilogFactory_SetCurrentConfigName_InvalidOperationException.ToFormatInvariant(configName));

		// Only the name is switched; the logger for it is built on the next CreateLogger.
		_currentConfigName = configName;
	}

	#region ILoggerFactory Members

	public void AddProvider(ILoggerProvider provider)
	{
		// Extra providers are not supported, and every call throws.
		throw new NotSupportedException();
	}

	/// <summary>
	/// Builds the Serilog logger for the current configuration at most once and caches it with its
	/// factory; later calls reuse them. A current name no longer registered (DEFAULT unregistered)
	/// throws InvalidOperationException.
	/// </summary>
	public Microsoft.Extensions.Logging.ILogger CreateLogger(string categoryName)
	{
		if (!_configs.TryGetValue(_currentConfigName, out var config))
			throw new InvalidOperationException(CB_Serilog.SerilogFactory_SetCurrentConfigName_InvalidOperationException.ToFormatInvariant(_currentConfigName));

		// Déjà en cache

		if (_factories.TryGetValue(_currentConfigName, out var factory))
		{
			return factory.CreateLogger(categoryName);
		}

		// Première instanciation

		var logger = config.CreateLogger();

		_loggers.Add(_currentConfigName, logger);

		var loggerFactory = new SerilogLoggerFactory(logger);

		_factories.Add(_currentConfigName, loggerFactory);

		return loggerFactory.CreateLogger(categoryName);
	}
	#endregion

	#region Enregistrement des configurations

	public void RegisterDefaultConfiguration(LoggerConfiguration config)
	{
		RegisterConfiguration(_defaultConfigName, config);
	}

	public void RegisterConfiguration(string configName, LoggerConfiguration config)
	{
		if (_configs.ContainsKey(configName))
		{
			// Disposes any logger already built from the old configuration, so a later
			// CreateLogger builds one from the replacement.
			TryCleanupLogger(configName);

			_configs[configName] = config;
			return;
		}

		_configs.Add(configName, config);
	}

	public void RegisterFromDefaultConfiguration(string configName, Action<LoggerConfiguration> appendConfiguration)
	{
		RegisterFromExistingConfiguration(_defaultConfigName, configName, appendConfiguration);
	}

	public void RegisterFromExistingConfiguration(string baseConfigName, string configName, Action<LoggerConfiguration> appendConfiguration)
	{
		if (!_configs.TryGetValue(baseConfigName, out var baseConfig))
			throw new InvalidOperationException(CB_Serilog.SerilogFactory_RegisterFromExistingConfiguration_InvalidOperationException.ToFormatInvariant(baseConfigName));

		// When the base has no cached logger yet, one is built here and cached with its factory.
		if (!_loggers.TryGetValue(baseConfigName, out var baseLogger))
		{
			baseLogger = baseConfig.CreateLogger();
			_loggers.Add(baseConfigName, baseLogger);
			_factories.Add(baseConfigName, new SerilogLoggerFactory(baseLogger));
		}

		// The new configuration accepts every level and writes each event into the base logger,
		// which then applies its own minimum level and sinks. appendConfiguration may add more
		// sinks or filters, or may be null. Because this configuration holds the base logger
		// instance, re-registering or unregistering the base name later disposes the logger that
		// the derived one writes to.
		LoggerConfiguration configNew = new LoggerConfiguration().MinimumLevel.Verbose().WriteTo.Sink(baseLogger, LogEventLevel.Verbose);

		appendConfiguration?.Invoke(configNew);

		RegisterConfiguration(configName, configNew);
	}

	public void UnregisterConfiguration(string configName)
	{
		if (!_configs.ContainsKey(configName))
			throw new InvalidOperationException(CB_Serilog.SerilogFactory_UnregisterConfiguration_InvalidOperationException.ToFormatInvariant(configName));

		TryCleanupLogger(configName);

		_configs.Remove(configName);

		// Falls back to DEFAULT so CreateLogger still has a name to look up, unless DEFAULT itself
		// was the one removed.
		if (_currentConfigName == configName) _currentConfigName = _defaultConfigName;
	}

	#endregion Enregistrement des configurations

	#region IDisposable Members

	public void Dispose()
	{
		foreach (var factoryItem in _factories.Values)
		{
			factoryItem.Dispose();
		}

		foreach (var loggerItem in _loggers.Values)
		{
			loggerItem.Dispose();
		}

		// After disposal the dictionaries are null, so any further call on this instance throws
		// NullReferenceException.
		_factories = null!;
		_loggers = null!;
		_configs = null!;
	}

	#endregion IDisposable Members

	#region Traitements internes

	private void TryCleanupLogger(string configName)
	{
		_factories.TryGetValue(configName, out var factory);

		if (factory != null)
		{
			factory.Dispose();
			_factories.Remove(configName);
		}

		_loggers.TryGetValue(configName, out var logger);

		if (logger != null)
		{
			logger.Dispose();
			_loggers.Remove(configName);
		}
	}
	#endregion Traitements internes
}
