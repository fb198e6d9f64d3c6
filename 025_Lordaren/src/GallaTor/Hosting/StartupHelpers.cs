/*
 * Startup helpers that assemble the application configuration, register file-system abstractions
 * and bind configuration sections to settings types. The two public configuration entry points
 * differ only in whether secrets are added, and both defer to InternalAddConfiguration, which
 * stacks JSON files, optional secrets and environment variables, then builds a throwaway
 * configuration just to log it in Development. MapSectionToSettings registers options binding and,
 * at Debug level, logs the bound values as indented JSON.
 */
using GallaTor.Logging;

using Microsoft.Extensions.Configuration;
using Microsoft.Extensions.DependencyInjection;
using Microsoft.Extensions.Hosting;
using Microsoft.Extensions.Logging;
using Microsoft.Extensions.Options;

using System;
using System.IO.Abstractions;
using System.Reflection;
using System.Text.Json;
using System.Threading;

namespace GallaTor.Hosting
{
    public static class StartupHelpers
    {
        /// <summary>
        /// Shared indented serializer options, used only for the Debug dump of bound settings.
        /// </summary>
        static readonly JsonSerializerOptions _jsonOptions = new() { WriteIndented = true };

        /// <summary>
        /// Loads configuration without secrets; AddConfigurationWithSecrets follows the same path
        /// with secrets enabled.
        /// </summary>
        public static void AddConfiguration(this IConfigurationBuilder configurationBuilder, IHostEnvironment environment, ILoggerFactory loggerFactory)
        {
            ArgumentNullException.ThrowIfNull(configurationBuilder, nameof(configurationBuilder));
            ArgumentNullException.ThrowIfNull(environment, nameof(environment));
            ArgumentNullException.ThrowIfNull(loggerFactory, nameof(loggerFactory));

            ILogger logger = loggerFactory.CreateLogger("AddConfiguration");
            InternalAddConfiguration(configurationBuilder, environment, logger, false);
        }

        public static void AddConfigurationWithSecrets(this IConfigurationBuilder configurationBuilder, IHostEnvironment environment, ILoggerFactory loggerFactory)
        {
            ArgumentNullException.ThrowIfNull(configurationBuilder, nameof(configurationBuilder));
            ArgumentNullException.ThrowIfNull(environment, nameof(environment));
            ArgumentNullException.ThrowIfNull(loggerFactory, nameof(loggerFactory));

            ILogger logger = loggerFactory.CreateLogger("AddConfigurationWithSecrets");
            InternalAddConfiguration(configurationBuilder, environment, logger, true);
        }

        /// <summary>
        /// All three are transient; IFileInfoFactory is taken from a freshly resolved IFileSystem
        /// on each request.
        /// </summary>
        public static void AddFileSystem(this IServiceCollection services)
        {
            ArgumentNullException.ThrowIfNull(services, nameof(services));

            services.AddTransient<IFileSystem, FileSystem>();
            services.AddTransient<IDirectory, DirectoryWrapper>();
            services.AddTransient<IFileInfoFactory>(provider => provider.GetService<IFileSystem>().FileInfo);
        }

        public static void MapSectionToSettings<TSettings>(this IServiceCollection services, IConfigurationRoot config, string sectionName, ILoggerFactory loggerFactory) where TSettings : class, IApplicationSettings
        {
            ArgumentNullException.ThrowIfNull(services, nameof(services));
            ArgumentNullException.ThrowIfNull(config, nameof(config));
            // An empty name is rejected too, with the same ArgumentNullException as null.
            if (string.IsNullOrEmpty(sectionName))
            {
                throw new ArgumentNullException(nameof(sectionName));
            }
            ArgumentNullException.ThrowIfNull(loggerFactory, nameof(loggerFactory));

            ILogger logger = loggerFactory.CreateLogger("MapSectionToSettings");

            Type settingsType = typeof(TSettings);

            logger.LogInformation("Configuration Mapping : Map <{typeName}> to '{sectionName}' configuration section", settingsType, sectionName);

            IConfigurationSection section = config.GetSection(sectionName) ?? throw new InvalidOperationException($"La section '{sectionName}' est introuvable dans la configuration actuelle.");

            services.Configure<TSettings>(section);

            // The section is bound a second time here only to log its contents; a section with no
            // values may bind to null, which is logged as NULL.
            if (logger.IsEnabled(LogLevel.Debug))
            {
                TSettings settingsContent = section.Get<TSettings>();
                if (settingsContent == null)
                {
                    logger.LogDebug("{typeName} => NULL", settingsType);
                }
                else
                {
                    logger.LogDebug("{typeName} => {jsonContent}", settingsType, logger.ConvertToJsonForLog(settingsContent, _jsonOptions));
                }
            }
        }

        /// <summary>
        /// Sources added later override earlier ones for the same key, so the order is
        /// appsettings.json, the environment file, secrets, then environment variables.
        /// </summary>
        static void InternalAddConfiguration(IConfigurationBuilder configurationBuilder, IHostEnvironment environment, ILogger logger, bool withSecrets)
        {
            logger.LogInformation(" Begin loading Configuration");
            logger.LogInformation("  Environment : {EnvironmentName}", environment.EnvironmentName);

            // Exact, case-sensitive comparison; it decides only whether the debug view is logged
            // below.
            bool isDevelopment = environment.EnvironmentName == "Development";

            // Both JSON files are optional; only appsettings.json reloads on change.
            configurationBuilder.SetBasePath(environment.ContentRootPath)
            .AddJsonFile("appsettings.json", optional: true, reloadOnChange: true)
            .AddJsonFile($"appsettings.{environment.EnvironmentName}.json", optional: true);

            if (withSecrets)
            {
                if (environment.IsDevelopment())
                {
                    configurationBuilder.AddUserSecrets(Assembly.GetExecutingAssembly());
                }
                else
                {
                    // Outside Development, startup blocks here, checking once a second until
                    // secrets.json exists in the content root; the loop has no attempt limit.
                    IFileSystem fs = new FileSystem();

                    int attempts = 0;
                    IFileInfo fileSecrets = fs.FileInfo.New(fs.Path.Combine(environment.ContentRootPath, "secrets.json"));
                    do
                    {
                        attempts++;

                        logger.LogInformation("  Configuration : Waiting for secrets.json (Attempt #{attempt})", attempts);
                        Thread.Sleep(1000);

                        fileSecrets.Refresh();
                    } while (!fileSecrets.Exists);

                    logger.LogInformation("  Configuration : Found secrets.json");
                    // One more second passes before the file is added as required and without
                    // reload.
                    Thread.Sleep(1000);
                    configurationBuilder.AddJsonFile("secrets.json", false, false);
                }
            }

            configurationBuilder.AddEnvironmentVariables();

            // This build serves only the debug view; the builder itself keeps its sources.
            IConfigurationRoot tempConfig = configurationBuilder.Build();

            if (isDevelopment)
            {
                // Values coming from a provider whose source path is secrets.json are shown as ***
                // instead of their real value.
                string debugView = tempConfig.GetDebugView(context =>
                    context.ConfigurationProvider is FileConfigurationProvider fileProvider && fileProvider.Source.Path == "secrets.json"
                        ? "***"
                        : context.Value);
                logger.LogDebug("Configuration courante :\n{GetDebugView}", debugView);
            }

            logger.LogInformation(" Finished loading Configuration");
        }
    }
}
