namespace GallaTor.Domain.Authorization.StrongIds;

/// <summary>Identifiant fort d'un utilisateur</summary>
public sealed record UserId(int UsrId)
{
	/// <summary>Identifiant de ce qui n'est pas encore enregistré</summary>
	public static UserId None { get; } = new UserId(0);
}
