using System.IO.Abstractions;

namespace GallaTor.Extensions;

/// <summary>Extensions de <see cref="IDirectoryInfo"/></summary>
public static class DirectoryInfoExtensions
{
	/// <summary>Liste les fichiers du répertoire qui répondent au filtre.</summary>
	public static List<IFileInfo> ListFiles(this IDirectoryInfo directory, string searchPattern, SearchOption searchOption)
	{
		ArgumentNullException.ThrowIfNull(directory, nameof(directory));

		return directory.GetFiles(searchPattern, searchOption).ToList();
	}
}
