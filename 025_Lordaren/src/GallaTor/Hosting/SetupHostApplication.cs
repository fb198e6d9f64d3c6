/*
 * Fluent extensions that drive host startup: Setup loads configuration and file-system services
 * and wraps the builder with its logger factory, then AddSerilog, MapSettings and RegisterServices
 * each act on that wrapper and return it, and Build ends the chain by building the host. Setup
 * must come first, since the later steps take the wrapper it returns. Each step logs its progress
 * through its own named logger.
 */
using GallaTor.Serilog;

using Microsoft.Extensions.Hosting;
using Microsoft.Extensions.Logging;

using Serilog;
using Serilog.Events;

using System;

namespace GallaTor.Hosting
{
    public static class SetupHostApplication
    {
        /// <summary>
        /// withSecrets picks the configuration path that also loads secrets: user secrets in
        /// Development, otherwise a secrets.json file that the call waits for.
        /// </summary>
        public static LoggedHostApplicationBuilder Setup(this HostApplicationBuilder builder, ILoggerFactory loggerFactory, bool withSecrets)
        {
            ArgumentNullException.ThrowIfNull(builder, nameof(builder));
            ArgumentNullException.ThrowIfNull(loggerFactory, nameof(loggerFactory));

            var logger = loggerFactory.CreateLogger("Setup");
            logger.LogInformation("Begin Setting Up Application");

            if (withSecrets)
            {
                builder.Configuration.AddConfigurationWithSecrets(builder.Environment, loggerFactory);
            }
            else
            {
                builder.Configuration.AddConfiguration(builder.Environment, loggerFactory);
            }

            logger.LogInformation("Adding FileSystem for running machine");
            builder.Services.AddFileSystem();

            logger.LogInformation("Finished Setting Up Application");

            return new LoggedHostApplicationBuilder(builder, loggerFactory);
        }

        /// <summary>
        /// The stored factory must be a SerilogFactory or the cast throws InvalidCastException; the
        /// caller's callback may be null and is then skipped.
        /// </summary>
        public static LoggedHostApplicationBuilder AddSerilog(this LoggedHostApplicationBuilder builder, Action<LoggerConfiguration, SerilogSinks, LogEventLevel> additionnalLoggerConfiguration)
        {
            ArgumentNullException.ThrowIfNull(builder, nameof(builder));

            var applicationBuilder = builder.ApplicationBuilder;

            SerilogStartupHelpers.SetupSerilog((SerilogFactory)builder.LoggerFactory, applicationBuilder.Services, applicationBuilder.Configuration, (configuration, defaultSink, minLevel) =>
            {
                additionnalLoggerConfiguration?.Invoke(configuration, defaultSink, minLevel);
            });

            return builder;
        }

        /// <summary>
        /// Binds the named configuration section to TSettings through the options system; a null
        /// section name throws.
        /// </summary>
        public static LoggedHostApplicationBuilder MapSettings<TSettings>(this LoggedHostApplicationBuilder builder, string section) where TSettings : class, IApplicationSettings
        {
            ArgumentNullException.ThrowIfNull(builder, nameof(builder));
            ArgumentNullException.ThrowIfNull(section, nameof(section));

            var applicationBuilder = builder.ApplicationBuilder;
            applicationBuilder.Services.MapSectionToSettings<TSettings>(applicationBuilder.Configuration, section, builder.LoggerFactory);

            return builder;
        }

        public static LoggedHostApplicationBuilder RegisterServices(this LoggedHostApplicationBuilder builder, Action<LoggedHostApplicationBuilder> registerServices)
        {
            ArgumentNullException.ThrowIfNull(builder, nameof(builder));
            ArgumentNullException.ThrowIfNull(registerServices, nameof(registerServices));

            var logger = builder.LoggerFactory.CreateLogger("RegisterServices");
            // Counting registrations before and after the callback lets the log report how many
            // services it added, e.g. 40 before and 47 after logs 7.
            int servicesBeforeCount = builder.ApplicationBuilder.Services.Count;

            logger.LogInformation("Begin Setting Up Services");

            registerServices?.Invoke(builder);

            int servicesAfterCount = builder.ApplicationBuilder.Services.Count;
            logger.LogInformation("Finished Setting Up Services : {nb} services were added.", servicesAfterCount - servicesBeforeCount);

            return builder;
        }

        /// <summary>
        /// Logs, then builds the host from the wrapped builder; HostApplicationBuilder allows Build
        /// only once.
        /// </summary>
        public static IHost Build(this LoggedHostApplicationBuilder builder)
        {
            ArgumentNullException.ThrowIfNull(builder, nameof(builder));

            var loggerFactory = builder.LoggerFactory;
            var logger = loggerFactory.CreateLogger("Build");

            logger.LogInformation("Building Application");
            return builder.ApplicationBuilder.Build();
        }
    }
}
