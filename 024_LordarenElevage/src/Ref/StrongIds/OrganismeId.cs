namespace Lordaren.Elevage.Ref.StrongIds;

/// <summary>Identifiant d'un organisme.</summary>
public sealed record OrganismeId(string OrgId);
