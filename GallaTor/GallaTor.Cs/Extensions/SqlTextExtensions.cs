using System.Text.RegularExpressions;

namespace GallaTor.Extensions;

public static class SqlTextExtensions
{
	private static readonly Regex Blanks = new Regex(@"\s+", RegexOptions.Compiled);

	/// <summary>
	/// Met un texte (une requête écrite sur plusieurs lignes) sur une seule ligne : chaque suite de blancs, fins de ligne
	/// comprises, devient une espace, et les blancs des bords sont ôtés.
	/// </summary>
	public static string Flatten(this string value) => value is null ? null : Blanks.Replace(value, " ").Trim();
}
