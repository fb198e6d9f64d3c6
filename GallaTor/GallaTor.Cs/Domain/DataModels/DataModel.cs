namespace GallaTor.Domain.DataModels;

/// <summary>Modèle de données identifié par un identifiant fort, chargeable depuis une ligne de base de données.</summary>
/// <typeparam name="TId">Type de l'identifiant fort</typeparam>
/// <typeparam name="TSelf">Type du modèle lui-même</typeparam>
public abstract class DataModel<TId, TSelf> where TSelf : DataModel<TId, TSelf>
{
	protected DataModel(TId id)
	{
		Id = id;
	}

	public TId Id { get; private set; }

	/// <summary>Charge le modèle depuis la ligne lue par l'ORM ; l'identifiant est celui que rend <see cref="PopulateFromDb"/>.</summary>
	protected void LoadFromDb(dynamic poco)
	{
		object row = poco;
		Id = PopulateFromDb(poco, row.GetType().Name);
	}

	/// <summary>Renseigne les propriétés depuis la ligne et rend l'identifiant du modèle.</summary>
	protected abstract TId PopulateFromDb(dynamic poco, string typeName);
}
