namespace GallaTor.Update;

/// <summary>Instruction de mise à jour portant sur un fichier.</summary>
public interface IUpdateFileInstruction
{
	UpdateAction Action { get; }

	int FileId { get; }

	string CheminRelatif { get; }

	string NomFichier { get; }

	string? Extension { get; }

	string FileFullName { get; }
}
