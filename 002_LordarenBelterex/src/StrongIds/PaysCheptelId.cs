namespace Lordaren.Belterex.StrongIds;

/// <summary>Identifiant d'un cheptel : le code de son pays et son numéro.</summary>
public sealed record PaysCheptelId(string CodePays, string NumeroCheptel)
{
	/// <summary>Code pays suivi du numéro, sans séparateur (ex. "FR67123456").</summary>
	public string PaysNumeroCheptel => CodePays + NumeroCheptel;
}
