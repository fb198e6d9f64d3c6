namespace Lordaren.InfraElevage.MajIC.StrongIds;

/// <summary>Identifiant de l'appartenance d'un élément à un programme.</summary>
public sealed record ProgElementId(ProgrammeId ProgrammeId, ElementId ElementId);
