namespace Lordaren.InfraElevage.MajIC.StrongIds;

/// <summary>Identifiant d'un élément de l'infocentre.</summary>
public sealed record ElementId(int EId)
{
	public override string ToString() => EId.ToString(System.Globalization.CultureInfo.InvariantCulture);
}
