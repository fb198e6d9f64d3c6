namespace GallaTor.Domain.Entities;

/// <summary>Colonnes de la clé primaire d'une table.</summary>
public interface IEntityKey
{
}
