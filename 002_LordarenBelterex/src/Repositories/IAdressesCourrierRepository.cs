namespace Lordaren.Belterex.Repositories;

/// <summary>Accès aux adresses courrier des cheptels.</summary>
public interface IAdressesCourrierRepository
{
	/// <summary>Requête de l'adresse du cheptel français dont le numéro est lié au paramètre <paramref name="numCheptelParamName"/>.</summary>
	string BuildSqlById(string numCheptelParamName);
}
