using System.Globalization;

namespace Lordaren.Core.StrongIds;

/// <summary>
/// Identifiant d'un tiers : son numéro dans sa typologie, son code d'entreprise BELLEMEX, son numéro de détenteur et la
/// date de début d'activité qui distingue ses fiches successives.
/// </summary>
public record TiersId(string Numero, TypologieTiers TypeTiers, string CodeBellemex, string NumeroDetenteur, DateTime DateDebutActivite = default)
{
	/// <summary>
	/// Numéro présenté comme dans les écrans, avec des espaces insécables pour qu'il ne soit jamais coupé : un cheptel
	/// "FR 01 234 567", une entreprise BELLEMEX "E" suivi de son numéro.
	/// </summary>
	public string FormattedNumeroTiersInsecable => FormatNumero().Replace(' ', '\u00A0');

	private string FormatNumero()
	{
		string numero = (Numero ?? string.Empty).Trim();
		switch (TypeTiers)
		{
			case TypologieTiers.Cheptel:
			case TypologieTiers.CheptelOSVosgienne:
				return int.TryParse(numero, NumberStyles.None, CultureInfo.InvariantCulture, out int num)
					? "FR " + num.ToString("00 000 000", CultureInfo.InvariantCulture)
					: "FR " + numero;
			case TypologieTiers.EntrepriseBellemex:
				return "E" + numero;
			default:
				return numero;
		}
	}
}
