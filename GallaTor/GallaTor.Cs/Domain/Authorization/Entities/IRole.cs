namespace GallaTor.Domain.Authorization.Entities;

/// <summary>Représente un rôle pour l'autorisation.</summary>
public interface IRole
{
}
