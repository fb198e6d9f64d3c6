using System.Security.Cryptography;

namespace GallaTor.Security;

/// <summary>Réglages du hachage des mots de passe (algorithme, taille du hash, nombre d'itérations).</summary>
public abstract class PasswordHelper
{
	protected PasswordHelper(HashAlgorithmName algorithm, int size, int iterations)
	{
		Algorithm = algorithm;
		Size = size;
		Iterations = iterations;
	}

	public HashAlgorithmName Algorithm { get; }

	public int Size { get; }

	public int Iterations { get; }
}
