namespace Lordaren.Elevage.Bellemex;

/// <summary>Usage d'une adresse BELLEMEX (bellemex.ADRESSE.TypeAdresse).</summary>
public enum BellemexAdresseType
{
	Juridique = 1,

	Correspondance = 2,

	Facturation = 3,

	Livraison = 4
}
