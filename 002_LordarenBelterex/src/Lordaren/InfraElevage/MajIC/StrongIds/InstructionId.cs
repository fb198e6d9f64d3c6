namespace Lordaren.InfraElevage.MajIC.StrongIds;

/// <summary>Identifiant d'une instruction SQL d'une table.</summary>
public sealed record InstructionId(int IId);
