using GallaTor.Extensions;

using Microsoft.Extensions.DependencyInjection;
using Microsoft.Extensions.DependencyInjection.Extensions;
using Microsoft.Extensions.Logging;

using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;

namespace GallaTor.Hosting
{
    /// <summary>Méthodes d'initialisation /d'intégration d'une architectures interne</summary>
    public static class SetupDerivedClasses
    {
        /// <summary>Charge les classes dérivées et les ajoute au container DI</summary>
        /// <typeparam name="TBaseType">Type de la classe mère des classes dérivées</typeparam>
        /// <param name="services">Container de services comprenant déjà les enregistrements des dépendances internes et externes</param>
        /// <param name="loggerFactory">LogFactory en mesure de produire des logger dans les classes utilisatrices de services.</param>
        /// <param name="mode">Mode d'enregistrement de la classe dans le container (singleton, scoped ou transient)</param>
        /// <param name="onlySealedClasses"><see langword="true"/> si l'on ne veut enregistrer que les classes scellées (<see langword="sealed"/>)</param>
        /// <param name="assemblyNameFilters">Filtres de chargement des assemblies</param>
        /// <returns>Services container initialisé</returns>
        public static IServiceCollection RegisterDerivedClassesFrom<TBaseType>(this IServiceCollection services, ILoggerFactory loggerFactory, DIRegisterMode mode, bool onlySealedClasses, params string[] assemblyNameFilters)
        {
            ArgumentNullException.ThrowIfNull(services, nameof(services));
            ArgumentNullException.ThrowIfNull(loggerFactory, nameof(loggerFactory));

            // With no filters given, the "*.*" pattern is used to search the assemblies.
            if (assemblyNameFilters.Length == 0)
            {
                assemblyNameFilters = assemblyNameFilters.Append("*.*").ToArray();
            }

            ILogger logger = loggerFactory.CreateLogger("RegisterDerivedClassesFrom");
            string logTitle = $"Classes dérivées de <{typeof(TBaseType).Name}> => ";
            logger.LogInformation(logTitle + "Recherche des classes dérivées dans les assembly nommés '{assemblyNameFilter}' (Options : mode = {mode}, onlySealedClasses = {onlySealedClasses})", string.Join(",", assemblyNameFilters), mode, onlySealedClasses);

            // Searching is anchored on the assembly that calls this method, so it must be called
            // directly from the code whose folder should be scanned.
            IEnumerable<Assembly> assemblies = Assembly.GetCallingAssembly().GetSameDirectoryAssemblies(assemblyNameFilters);
            logger.LogDebug(logTitle + "{Count} assembly trouvés", assemblies.Count());

            List<Type> derivedClasses = [];

            // When no assembly is found the inner search is skipped, and the zero-count warning
            // below is logged.
            if (assemblies.Any())
            {
                derivedClasses = InnerRegisterDerivedClassesFrom<TBaseType>(services, assemblies, logger, logTitle, derivedClasses, mode, onlySealedClasses);
            }

            if (derivedClasses.Count == 0)
            {
                logger.LogWarning(logTitle + "Aucune classe dérivée n'a été enregistrée dans l'injection de dépendance.");
            }
            else
            {
                logger.LogInformation(logTitle + "{Count} classes dérivées ont été enregistrées dans l'injection de dépendances.", derivedClasses.Count);
            }

            return services;
        }

        /// <summary>Recherche et ajoute les classes dérivées, enregistre les services dans le container DI.</summary>
        /// <typeparam name="TBaseType">Type de la classe mère des classes dérivées</typeparam>
        /// <param name="services">Container de services comprenant déjà les enregistrements des dépendances internes et externes</param>
        /// <param name="assemblies">Liste de tous les assemblies à charger</param>
        /// <param name="logger">Logger</param>
        /// <param name="logTitle">Titre des logs génériques</param>
        /// <param name="derivedClasses">Classe dérivées à enregistrer</param>
        /// <param name="mode">Mode d'enregistrement de la classe dans le container (singleton, scoped ou transient)</param>
        /// <param name="onlySealedClasses"><see langword="true"/> si l'on ne veut enregistrer que les classes scellées (<see langword="sealed"/>)</param>
        /// <returns>Liste mise à jour des classes dérivées</returns>
        private static List<Type> InnerRegisterDerivedClassesFrom<TBaseType>(IServiceCollection services, IEnumerable<Assembly> assemblies, ILogger logger, string logTitle, List<Type> derivedClasses, DIRegisterMode mode, bool onlySealedClasses)
        {
            foreach (Assembly assembly in assemblies)
            {
                int loadingCount = 0;

                logger.LogDebug(logTitle + "Recherche des classes dérivées dans l'assembly '{assName}'.", assembly.GetCompactName());
                IEnumerable<Type> assemblyItems = assembly.DiscoverClasses<TBaseType>();

                foreach (Type item in assemblyItems)
                {
                    // Only types that were actually registered are counted; unsealed types skipped
                    // by the filter are left out.
                    if (RegisterItem(services, item, mode, onlySealedClasses))
                    {
                        logger.LogTrace(logTitle + "Registred '{itemName}' in assembly '{assName}' (Namespace : {namespace})", item.Name, assembly.GetCompactName(), item.Namespace);
                        derivedClasses.Add(item);

                        loadingCount++;
                    }
                }

                if (loadingCount == 0)
                {
                    logger.LogDebug(logTitle + "Aucune classe dérivée n'a été trouvée dans l'assembly '{assName}'.", assembly.GetCompactName());
                }
                else
                {
                    logger.LogDebug(logTitle + "{count} classes dérivées ont été chargées depuis l'assembly '{assName}'.", loadingCount, assembly.GetCompactName());
                }
            }

            return derivedClasses;
        }

        private static bool RegisterItem(IServiceCollection services, Type item, DIRegisterMode mode, bool onlySealedClasses)
        {
            // A non-short-circuit & is used, but both operands are plain bools, so the result is
            // the same as &&.
            if (onlySealedClasses & !item.IsSealed)
            {
                return false;
            }

            // The TryAdd methods leave an existing registration for the same type untouched, so a
            // class that was registered earlier keeps its lifetime, yet is still counted as
            // registered here.
            switch (mode)
            {
                case DIRegisterMode.Singleton:
                    services.TryAddSingleton(item);
                    break;
                case DIRegisterMode.Scoped:
                    services.TryAddScoped(item);
                    break;
                case DIRegisterMode.Transient:
                    services.TryAddTransient(item);
                    break;
                default:
                    // Only the three known modes are accepted; any other enum value throws.
                    throw new ArgumentException($"Le mode {Enum.GetName(typeof(DIRegisterMode), mode)} n'est pas prise en charge pour l'injection de dépendances.");
            }
            return true;
        }
    }
}
