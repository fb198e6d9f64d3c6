namespace Lordaren.Elevage.Bellemex.StrongIds;

/// <summary>Identifiant d'une entreprise BELLEMEX.</summary>
public sealed record EntrepriseBellemexId(string EntId);
