namespace Lordaren.Elevage.Ref.StrongIds;

/// <summary>Identifiant de la synchronisation d'une comptabilité avec un logiciel.</summary>
public sealed record ComptabiliteSyncId(string CdComptabilite, string CdLogiciel);
