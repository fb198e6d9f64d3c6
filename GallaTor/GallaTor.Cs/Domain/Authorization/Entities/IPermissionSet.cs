namespace GallaTor.Domain.Authorization.Entities;

/// <summary>Représente un jeu de permissions d'un rôle sur une ressource pour l'autorisation.</summary>
public interface IPermissionSet
{
}
