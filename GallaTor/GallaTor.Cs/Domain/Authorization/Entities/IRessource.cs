namespace GallaTor.Domain.Authorization.Entities;

/// <summary>Représente une ressource pour l'autorisation.</summary>
public interface IRessource
{
}
