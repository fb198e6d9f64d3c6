namespace Lordaren.Elevage.Ref.StrongIds;

/// <summary>Identifiant d'un paramètre de comptabilité.</summary>
public sealed record ComptabiliteParamId(int IdParamCompta);
