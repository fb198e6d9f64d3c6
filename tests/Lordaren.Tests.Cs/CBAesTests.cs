/*
 * Checks that CBAes.CreateAes builds the same AES key and IV from the same password and number, so
 * that text encrypted with one instance decrypts with another. Different passwords give different
 * 32-byte keys.
 */
using System.Security.Cryptography;
using System.Text;
using GallaTor.Cryptography;

namespace Lordaren.Tests;

public class CBAesTests
{
	static byte[] Encrypt(Aes aes, string text)
	{
		using var encryptor = aes.CreateEncryptor();
		byte[] data = Encoding.UTF8.GetBytes(text);
		// TransformFinalBlock processes the whole buffer and its padding in one call.
		return encryptor.TransformFinalBlock(data, 0, data.Length);
	}

	static string Decrypt(Aes aes, byte[] data)
	{
		using var decryptor = aes.CreateDecryptor();
		return Encoding.UTF8.GetString(decryptor.TransformFinalBlock(data, 0, data.Length));
	}

	[Fact]
	public void SamePasswords_DecryptWhatTheyEncrypted()
	{
		byte[] secret = Encrypt(CBAes.CreateAes("motdepasse", 2024), "Données à protéger");

		Assert.Equal("Données à protéger", Decrypt(CBAes.CreateAes("motdepasse", 2024), secret));
	}

	[Fact]
	public void OtherPassword_GivesAnotherKey()
	{
		using Aes first = CBAes.CreateAes("motdepasse");
		using Aes other = CBAes.CreateAes("autre");

		Assert.Equal(32, first.Key.Length);
		Assert.NotEqual(first.Key, other.Key);
	}
}
