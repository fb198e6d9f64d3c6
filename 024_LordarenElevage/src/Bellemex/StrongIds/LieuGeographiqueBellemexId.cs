namespace Lordaren.Elevage.Bellemex.StrongIds;

/// <summary>Identifiant d'un lieu géographique BELLEMEX.</summary>
public sealed record LieuGeographiqueBellemexId(string LgId);
