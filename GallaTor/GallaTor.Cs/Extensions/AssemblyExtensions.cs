using System.Reflection;

namespace GallaTor.Extensions;

/// <summary>Extensions de <see cref="Assembly"/></summary>
public static class AssemblyExtensions
{
	/// <summary>Nom court de l'assembly (sans version ni culture).</summary>
	public static string GetCompactName(this Assembly assembly)
	{
		return assembly.GetName().Name;
	}

	/// <summary>Charge les assemblies (.dll, .exe) du répertoire de l'assembly fourni dont le nom répond à l'un des filtres.</summary>
	public static IEnumerable<Assembly> GetSameDirectoryAssemblies(this Assembly assembly, params string[] assemblyNameFilters)
	{
		ArgumentNullException.ThrowIfNull(assembly, nameof(assembly));

		string directory = Path.GetDirectoryName(assembly.Location);
		var paths = new SortedSet<string>(StringComparer.OrdinalIgnoreCase);

		foreach (string filter in assemblyNameFilters)
		{
			foreach (string path in Directory.GetFiles(directory, filter))
			{
				string extension = Path.GetExtension(path);
				if (extension.Equals(".dll", StringComparison.OrdinalIgnoreCase) || extension.Equals(".exe", StringComparison.OrdinalIgnoreCase))
				{
					paths.Add(path);
				}
			}
		}

		var assemblies = new List<Assembly>();
		foreach (string path in paths)
		{
			try
			{
				assemblies.Add(Assembly.LoadFrom(path));
			}
			catch (BadImageFormatException)
			{
				// Fichier natif : ce n'est pas un assembly .NET.
			}
		}
		return assemblies;
	}

	/// <summary>Classes concrètes de l'assembly qui dérivent de <typeparamref name="TBaseType"/> (ou l'implémentent).</summary>
	public static IEnumerable<Type> DiscoverClasses<TBaseType>(this Assembly assembly)
	{
		Type[] types;
		try
		{
			types = assembly.GetTypes();
		}
		catch (ReflectionTypeLoadException ex)
		{
			types = ex.Types.Where(t => t != null).ToArray();
		}

		return types.Where(t => t.IsClass && !t.IsAbstract && typeof(TBaseType).IsAssignableFrom(t) && t != typeof(TBaseType));
	}
}
