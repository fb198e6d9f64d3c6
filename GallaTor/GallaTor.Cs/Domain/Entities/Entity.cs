namespace GallaTor.Domain.Entities;

/// <summary>Entité du domaine identifiée par un identifiant fort, chargeable depuis une ligne de base de données.</summary>
/// <typeparam name="TId">Type de l'identifiant fort</typeparam>
/// <typeparam name="TSelf">Type de l'entité elle-même</typeparam>
public abstract class Entity<TId, TSelf> where TSelf : Entity<TId, TSelf>
{
	public TId Id { get; private set; }

	/// <summary>Charge l'entité depuis la ligne lue par l'ORM ; l'identifiant est celui que rend <see cref="PopulateFromDb"/>.</summary>
	protected void LoadFromDb(dynamic poco)
	{
		object row = poco;
		Id = PopulateFromDb(poco, row.GetType().Name);
	}

	/// <summary>Renseigne les propriétés depuis la ligne et rend l'identifiant de l'entité.</summary>
	protected abstract TId PopulateFromDb(dynamic poco, string typeName);
}
