namespace GallaTor.Domain.Models;

/// <summary>Ligne d'une table ou d'une vue lue par Dapper (colonnes non clés comprises).</summary>
public interface IModel
{
}
