namespace GallaTor.Domain.Authorization.Entities;

/// <summary>Représente une application pour l'autorisation.</summary>
public interface IApplication
{
}
