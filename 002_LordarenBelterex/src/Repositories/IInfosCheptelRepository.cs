namespace Lordaren.Belterex.Repositories;

/// <summary>Accès aux informations des cheptels.</summary>
public interface IInfosCheptelRepository
{
	/// <summary>Requête des informations du cheptel français dont le numéro est lié au paramètre <paramref name="cheptelParamName"/>.</summary>
	string BuildSqlById(string cheptelParamName);
}
