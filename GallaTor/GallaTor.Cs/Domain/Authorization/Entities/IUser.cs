namespace GallaTor.Domain.Authorization.Entities;

/// <summary>Représente un utilisateur pour l'autorisation.</summary>
public interface IUser
{
	string Login { get; }

	string Domaine { get; }

	string CdOrganisme { get; }
}
