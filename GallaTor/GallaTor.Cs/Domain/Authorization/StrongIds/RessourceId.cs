namespace GallaTor.Domain.Authorization.StrongIds;

/// <summary>Identifiant fort d'une ressource</summary>
public sealed record RessourceId(int ResId)
{
	/// <summary>Identifiant de ce qui n'est pas encore enregistré</summary>
	public static RessourceId None { get; } = new RessourceId(0);
}
