namespace GallaTor.Domain.Authorization.StrongIds;

/// <summary>Identifiant fort d'une application</summary>
public sealed record ApplicationId(int AppId)
{
	/// <summary>Identifiant de ce qui n'est pas encore enregistré</summary>
	public static ApplicationId None { get; } = new ApplicationId(0);
}
