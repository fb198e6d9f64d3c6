namespace Lordaren.InfraElevage.MajIC;

/// <summary>Façon dont un élément est rechargé (valeurs de majic.ELEMENTS.ModeRechargement).</summary>
public enum ModeRechargement
{
	None = 0,

	/// <summary>Dans une transaction (petites tables).</summary>
	Transactionnel = 1,

	/// <summary>Par un fichier de lot exécuté hors transaction (grosses tables).</summary>
	NonTransactionnel = 2
}
