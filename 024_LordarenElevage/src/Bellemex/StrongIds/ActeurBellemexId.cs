namespace Lordaren.Elevage.Bellemex.StrongIds;

/// <summary>Identifiant d'un acteur BELLEMEX.</summary>
public sealed record ActeurBellemexId(string ActId);
