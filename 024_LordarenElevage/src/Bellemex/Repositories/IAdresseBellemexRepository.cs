namespace Lordaren.Elevage.Bellemex.Repositories;

/// <summary>Accès aux adresses BELLEMEX.</summary>
public interface IAdresseBellemexRepository
{
	/// <summary>Requête de l'adresse d'un usage donné de l'objet dont l'identifiant est lié au paramètre <paramref name="parentIdParamName"/>.</summary>
	string BuildSqlById(string parentIdParamName, BellemexTableType typeTable, BellemexAdresseType typeAdresse);
}
