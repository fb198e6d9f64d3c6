/*
 * Describes one update step for a file. Instances are built only through CreateOrUpdate or Delete,
 * which copy the file's relative path, name and extension.
 */
namespace GallaTor.Update;

public sealed class UpdateFileInstruction : IUpdateFileInstruction
{
	private UpdateFileInstruction(UpdateAction action, int fileId, IApplicationFile file)
	{
		Action = action;

		this.FileId = fileId;

		this.CheminRelatif = file.CheminRelatif;
		this.NomFichier = file.NomFichier;
		Extension = file.Extension;
	}

	public UpdateAction Action { get; set; }

	public int FileId { get; private set; }

	public string CheminRelatif { get; }

	public string NomFichier { get; }

	public string? Extension { get; }

	public string FileFullName => NomFichier + Extension;

	public static UpdateFileInstruction CreateOrUpdate(IApplicationFile file)
	{
		if (file == null) throw new ArgumentNullException(nameof(file));

		// Only files with an identifier above zero can be downloaded; ApplicationFile objects
		// report -1.
		if (file.FileId <= 0) throw new InvalidOperationException("Le fichier '" + file.NomFichier + file.Extension + "' qui devrait être récupéré par la mise à jour ne comporte pas d'identifiant valide.");

		return new UpdateFileInstruction(UpdateAction.Dowload, file.FileId, file);
	}

	public static UpdateFileInstruction Delete(IApplicationFile file)
	{
		if (file == null) throw new ArgumentNullException(nameof(file));

		// Deletions carry no identifier, so -1 is used.
		return new UpdateFileInstruction(UpdateAction.Delete, -1, file);
	}

	public override int GetHashCode()
	{
		// Hashes only the relative path and full file name, so Action and FileId do not affect the
		// result.
		return HashCode.Combine(this.CheminRelatif, this.FileFullName);
	}
}
