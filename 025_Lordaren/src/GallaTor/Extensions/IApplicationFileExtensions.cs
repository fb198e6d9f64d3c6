/*
 * Decides whether two application files match: same location key, then same Taille, then same
 * Hash, the first mismatch returning false.
 */
using GallaTor.Update;

using System;

namespace GallaTor.Extensions
{
    public static class IApplicationFileExtensions
    {
        public static bool IsSameAs(this IApplicationFile file, IApplicationFile other)
        {
            if (file.ComputeKey() != other.ComputeKey())
            {
                return false;
            }

            if (file.Taille != other.Taille)
            {
                return false;
            }

            if (file.Hash != other.Hash)
            {
                return false;
            }

            return true;
        }

        public static int ComputeKey(this IApplicationFile file)
        {
            // Backslashes become slashes, so "a\b" and "a/b" give one key; HashCode is seeded per
            // process, so keys only compare within one run.
            string chemin = file.CheminRelatif.Replace("\\", "/");

            return HashCode.Combine(chemin, file.NomFichier, file.Extension);
        }
    }
}
