namespace Lordaren.InfraElevage.MajIC.StrongIds;

/// <summary>Identifiant d'un programme de rechargement (ex. "NX").</summary>
public sealed record ProgrammeId(string PId);
