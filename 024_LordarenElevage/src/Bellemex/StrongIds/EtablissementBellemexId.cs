namespace Lordaren.Elevage.Bellemex.StrongIds;

/// <summary>Identifiant d'un établissement BELLEMEX (bellemex.LOCATION).</summary>
public sealed record EtablissementBellemexId(string LocId);
