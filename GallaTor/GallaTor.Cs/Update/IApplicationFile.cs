namespace GallaTor.Update;

/// <summary>Fichier d'une application, installé ou publié.</summary>
public interface IApplicationFile
{
	int FileId { get; }

	string NomFichier { get; }

	string? Extension { get; }

	string CheminRelatif { get; }

	long Taille { get; }

	DateTime DateModif { get; }

	string Hash { get; }
}
