using GallaTor.Extensions;

using System;
using System.Security.Cryptography;
using System.Text;

namespace GallaTor.Cryptography
{
    /// <summary>Permet de créer un objet Aes en vue de chiffrer et de déchiffrer des données.</summary>
    /// <remarks>
    /// Le chiffrement/déchiffrement opèrent toujours des des tableaux d'octes (<see cref="Byte"/>[]) ; pour convertir au mieux les chaînes, on utilise le format UTF-8 considéré comme un standard.
    /// </remarks>
    internal static class CBAes
    {
        /// <summary>Créée un objet Aes via un premier mot de passe.</summary>
        /// <typeparam name="T1">Type du mot de passe</typeparam>
        /// <param name="pwd1">Premier mot de passe utilisé pour générer l'objet</param>
        /// <returns>Objet Aes automatique</returns>
        public static Aes CreateAes<T1>(T1 pwd1)
        {
            // The second and third parts are fixed literals, so the key depends only on pwd1 and
            // the current UTC date.
            return CreateAes(pwd1, "<DEFAULT_PASSWORD_2>", "<DEFAULT_PASSWORD_3>");
        }

        /// <summary>Créée un objet Aes via un premier et second mot de passe.</summary>
        /// <typeparam name="T1">Type du premier mot de passe</typeparam>
        /// <typeparam name="T2">Type du second mot de passe</typeparam>
        /// <param name="pwd1">Premier mot de passe utilisé pour générer l'objet</param>
        /// <param name="pwd2">Second mot de passe utilisé pour générer l'objet</param>
        /// <returns>Objet Aes automatique</returns>
        public static Aes CreateAes<T1, T2>(T1 pwd1, T2 pwd2)
        {
            return CreateAes(pwd1, pwd2, "<ALTERNATE_PASSWORD_3>");
        }

        /// <summary>Créée un objet Aes via un premier et second mot de passe.</summary>
        /// <typeparam name="T1">Type du premier mot de passe</typeparam>
        /// <typeparam name="T2">Type du second mot de passe</typeparam>
        /// <typeparam name="T3">Type du troisième mot de passe</typeparam>
        /// <param name="pwd1">Premier mot de passe utilisé pour générer l'objet</param>
        /// <param name="pwd2">Second mot de passe utilisé pour générer l'objet</param>
        /// <param name="pwd3">Troisième mot de passe utilisé pour générer l'objet</param>
        /// <returns>Objet Aes automatique</returns>
        public static Aes CreateAes<T1, T2, T3>(T1 pwd1, T2 pwd2, T3 pwd3)
        {
            SHA256 mySHA256 = SHA256.Create();

            // Each argument goes through ToString(), so a null argument throws, and a type without
            // an override contributes its type name.
            string pwd = pwd1.ToString() + pwd2.ToString() + pwd3.ToString();
            byte[] pwdHash = mySHA256.ComputeHash(Encoding.UTF8.GetBytes(pwd));

            // The salt contains the UTC date, so the derived key and IV change at UTC midnight.
            // Data encrypted on one day cannot be decrypted with an object created on another day.
            string salt = "CBAes" + DateTime.UtcNow.Date.ToCustomString(@"*dd!*.MM.;!yyyy@^");
            byte[] saltHash = mySHA256.ComputeHash(Encoding.UTF8.GetBytes(salt));

            Aes ret = Aes.Create();
            // The 8-byte salt takes its even positions from the date hash and its odd positions
            // from the password hash.
            byte[] finalSalt =
            [
                saltHash[0],
                pwdHash[1],
                saltHash[2],
                pwdHash[3],
                saltHash[4],
                pwdHash[5],
                saltHash[6],
                pwdHash[7],
            ];

            ret.Padding = PaddingMode.PKCS7;
            ret.Mode = CipherMode.CBC;

            // 32 bytes gives an AES-256 key; the IV below is the 16-byte AES block size.
            Rfc2898DeriveBytes k1 = new(pwdHash, finalSalt, 1712, HashAlgorithmName.SHA256);
            ret.Key = k1.GetBytes(32);

            // The IV comes only from the date and the password hash, so every encryption on the
            // same day with the same inputs uses the same IV.
            Rfc2898DeriveBytes k2 = new(saltHash, finalSalt, 1977, HashAlgorithmName.SHA256);
            ret.IV = k2.GetBytes(16);

            return ret;
        }
    }
}
