namespace GallaTor.Core;

/// <summary>Algorithme de hachage du contenu d'un fichier.</summary>
public enum HashType
{
	SHA256
}
