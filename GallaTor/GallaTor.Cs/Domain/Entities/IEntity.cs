namespace GallaTor.Domain.Entities;

/// <summary>Ligne d'une table telle que la base la donne (colonnes non clés comprises).</summary>
public interface IEntity
{
}
