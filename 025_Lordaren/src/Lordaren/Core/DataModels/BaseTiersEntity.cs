using GallaTor.Domain.Entities;

namespace Lordaren.Core.DataModels;

/// <summary>Ligne d'une table ou vue de tiers (cheptels, entreprises BELLEMEX), dont la clé est celle du tiers.</summary>
public abstract class BaseTiersEntity : TiersEntityKey, IEntity
{
}
