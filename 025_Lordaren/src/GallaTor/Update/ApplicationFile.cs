/*
 * Captures one local file's name, extension, directory relative to an application root, size, last
 * write time and a ToHash digest using HashType.SHA256, all read through the file system
 * abstraction.
 */
using System.IO.Abstractions;
using GallaTor.Core;
using GallaTor.Extensions;


namespace GallaTor.Update;

public sealed class ApplicationFile : IApplicationFile
{
	public ApplicationFile(IFileInfo fichier, IDirectoryInfo rootDirectory)
	{
		if (fichier == null) throw new ArgumentNullException(nameof(fichier));

		if (rootDirectory == null) throw new ArgumentNullException(nameof(rootDirectory));

		// Chemin relatif
		var fileSystem = fichier.FileSystem;

		// Example: root C:\app and file C:\app\bin\x.dll give "bin"; a file directly in the root
		// gives ".".
		this.CheminRelatif = Path.GetRelativePath(rootDirectory.FullName, fichier.DirectoryName!);

		Extension = fichier.Extension;

		if (string.IsNullOrEmpty(Extension))
		{
			NomFichier = fichier.Name;
		}
		else
		{
			NomFichier = fichier.Name.Replace(Extension ?? "", string.Empty);
		}

		this.DateModif = fichier.LastWriteTime;

		this.Taille = fichier.Length;
		this.Hash = fichier.ToHash(HashType.SHA256);
	}

	/// <summary>
	/// Always -1, so UpdateFileInstruction.CreateOrUpdate rejects these objects.
	/// </summary>
	public int FileId => -1;

	public string NomFichier { get; private set; } = null!;

	public string? Extension { get; private set; }

	public string CheminRelatif { get; private set; }

	public long Taille { get; private set; }

	public DateTime DateModif { get; private set; }

	public string Hash { get; private set; } = null!;
}
