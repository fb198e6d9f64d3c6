namespace GallaTor.Domain.Authorization.StrongIds;

/// <summary>Identifiant fort d'un rôle</summary>
public sealed record RoleId(int RolId)
{
	/// <summary>Identifiant de ce qui n'est pas encore enregistré</summary>
	public static RoleId None { get; } = new RoleId(0);
}
