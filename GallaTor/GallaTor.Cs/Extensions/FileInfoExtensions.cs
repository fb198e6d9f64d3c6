/*
 * Hashes a file's content, read through the file abstraction's stream. Only SHA256 is handled; any
 * other value throws.
 */
using System.IO.Abstractions;
using System.Security.Cryptography;
using GallaTor.Core;

namespace GallaTor.Extensions;

/// <summary>Extensions de <see cref="IFileInfo"/></summary>
public static class FileInfoExtensions
{
	/// <summary>Empreinte du contenu du fichier, en hexadécimal majuscule.</summary>
	public static string ToHash(this IFileInfo file, HashType hashType)
	{
		ArgumentNullException.ThrowIfNull(file, nameof(file));

		using HashAlgorithm algorithm = hashType switch
		{
			HashType.SHA256 => SHA256.Create(),
			_ => throw new ArgumentOutOfRangeException(nameof(hashType))
		};
		using Stream stream = file.OpenRead();

		// BitConverter joins bytes with dashes, as in "0A-FF"; removing the dashes gives "0AFF".
		return BitConverter.ToString(algorithm.ComputeHash(stream)).Replace("-", string.Empty);
	}
}
