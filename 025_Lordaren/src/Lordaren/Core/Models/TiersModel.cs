namespace Lordaren.Core.Models;

/// <summary>Ligne de la table des tiers (dbo.TIERS).</summary>
public class TiersModel : BaseTiersModel
{
}
