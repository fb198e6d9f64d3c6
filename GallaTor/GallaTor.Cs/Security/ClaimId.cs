namespace GallaTor.Security;

/// <summary>Nom d'un claim de jeton.</summary>
public sealed record ClaimId(string Value)
{
	public override string ToString() => Value;
}
