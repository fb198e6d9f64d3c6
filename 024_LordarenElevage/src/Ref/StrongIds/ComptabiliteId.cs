namespace Lordaren.Elevage.Ref.StrongIds;

/// <summary>Identifiant d'une comptabilité.</summary>
public sealed record ComptabiliteId(string CptId);
