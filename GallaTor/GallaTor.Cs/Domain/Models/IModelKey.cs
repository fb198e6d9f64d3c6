namespace GallaTor.Domain.Models;

/// <summary>Colonnes de la clé d'une table ou d'une vue lue par Dapper.</summary>
public interface IModelKey
{
}
