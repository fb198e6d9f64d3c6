namespace Lordaren.Belterex.StrongIds;

/// <summary>Identifiant d'un détenteur : le code de son pays et son numéro.</summary>
public sealed record PaysDetenteurId(string CodePays, string NumeroDetenteur);
