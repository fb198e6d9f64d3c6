namespace GallaTor.Domain.Authorization.Entities;

/// <summary>Représente une permission pour l'autorisation.</summary>
public interface IPermission
{
}
