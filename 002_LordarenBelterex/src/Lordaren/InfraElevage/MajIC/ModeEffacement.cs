namespace Lordaren.InfraElevage.MajIC;

/// <summary>Effacement de la table locale avant son rechargement (valeurs de majic.TABLES.ModeEffacement).</summary>
public enum ModeEffacement
{
	None = 0,

	Aucun = 1,

	Total = 2,

	/// <summary>Les lignes qui répondent aux conditions d'effacement de la table.</summary>
	Select = 3
}
