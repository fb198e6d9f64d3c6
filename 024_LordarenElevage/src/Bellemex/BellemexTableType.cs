namespace Lordaren.Elevage.Bellemex;

/// <summary>Table BELLEMEX à laquelle une adresse (bellemex.ADRESSE.TypeTable) est rattachée.</summary>
public enum BellemexTableType
{
	Entreprise = 1,

	/// <summary>Établissement (bellemex.LOCATION).</summary>
	Location = 2,

	LieuGeographique = 3
}
