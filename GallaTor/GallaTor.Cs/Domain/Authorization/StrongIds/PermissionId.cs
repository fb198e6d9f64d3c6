namespace GallaTor.Domain.Authorization.StrongIds;

/// <summary>Identifiant fort d'une permission</summary>
public sealed record PermissionId(int PermId)
{
	/// <summary>Identifiant de ce qui n'est pas encore enregistré</summary>
	public static PermissionId None { get; } = new PermissionId(0);
}
