namespace Lordaren.Elevage.Bellemex.StrongIds;

/// <summary>Identifiant d'une adresse BELLEMEX : l'objet qui la porte, sa table et l'usage de l'adresse.</summary>
public sealed record AdresseBellemexId(string ParentId, BellemexTableType TypeTable, BellemexAdresseType TypeAdresse);
