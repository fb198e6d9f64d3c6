namespace Lordaren.InfraElevage.MajIC.StrongIds;

/// <summary>Identifiant d'une table d'un élément.</summary>
public sealed record TableId(int TId);
