using Lordaren.Elevage.Ipg.StrongIds;
using System;
using System.Collections.Generic;

namespace Lordaren.ReloadProcess.Bellemex;
/// <summary>
/// Gère le cas de la redondance d'une anomalie de tiers sur différents résultats
/// </summary>
public sealed class AnomalieTiersSet : HashSet<string>
{
    /// <summary>
    /// Ajoute un couple id - résultat à l'ensemble
    /// </summary>
    /// <param name="id">Identifiant de l'anomalie</param>
    /// <param name="resultat">Catégorie de l'anomalie</param>
    public void Add(AnoChepBellemexId id, TiersBellemexCheckResultType resultat)
    {
        var key = BuildKey(id, resultat);
        // Adding a pair that is already present leaves the set unchanged.
        Add(key);
    }

    /// <summary>
    /// Vérifie si un anomalie de Tiers persiste toujours
    /// </summary>
    /// <param name="id">Identifiant de l'anomalie</param>
    /// <param name="resultat">Catégorie de l'anomalie</param>
    public bool Contains(AnoChepBellemexId id, TiersBellemexCheckResultType resultat)
    {
        var key = BuildKey(id, resultat);
        return Contains(key);
    }

    private static string BuildKey(AnoChepBellemexId id, TiersBellemexCheckResultType resultat)
    {
        // A null id throws here, so Add and Contains both reject it before any key is built.
        ArgumentNullException.ThrowIfNull(id);
        // The key joins the id's text with the numeric enum value, so a result whose value is 3
        // gives a key ending in "-3". Renaming enum members leaves keys unchanged, but renumbering
        // them does not.
        return $"{id}-{(int)resultat}";
    }

    new void Add(string item)
    {
        base.Add(item);
    }

    new bool Contains(string item)
    {
        return base.Contains(item);
    }
}
