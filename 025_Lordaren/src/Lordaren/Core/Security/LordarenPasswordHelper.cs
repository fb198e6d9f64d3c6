/*
 * Configures the base password helper with SHA-256 and the fixed values 64 and 35000.
 */
using System.Security.Cryptography;
using GallaTor.Security;

namespace Lordaren.Core.Security;

public sealed class LordarenPasswordHelper : PasswordHelper
{
    public LordarenPasswordHelper() : base(HashAlgorithmName.SHA256, 64, 35000)
    { }
}
