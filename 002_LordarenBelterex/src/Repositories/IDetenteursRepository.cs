namespace Lordaren.Belterex.Repositories;

/// <summary>Accès aux détenteurs.</summary>
public interface IDetenteursRepository
{
	/// <summary>Requête du détenteur français dont le numéro est lié au paramètre <paramref name="numDetenteurParamName"/>.</summary>
	string BuildSqlById(string numDetenteurParamName);
}
