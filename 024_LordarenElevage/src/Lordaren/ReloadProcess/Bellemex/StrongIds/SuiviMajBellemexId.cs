namespace Lordaren.ReloadProcess.Bellemex.StrongIds;

/// <summary>Identifiant du suivi de rechargement d'une table BELLEMEX : le nom de la table (ex. "ENTERPRISE").</summary>
public sealed record SuiviMajBellemexId(string Id);
