using GallaTor.Domain.Entities;

namespace Lordaren.InfraElevage.MajIC.Entities;

/// <summary>Élément, table ou instruction rechargé, avec les statistiques de son dernier traitement (colonnes NbEnr et TpsExec).</summary>
public abstract class MajICEntity<TId, TSelf> : Entity<TId, TSelf> where TSelf : MajICEntity<TId, TSelf>
{
	/// <summary>Nombre d'enregistrements du dernier traitement (-1 : plusieurs tables d'un élément).</summary>
	public int? NombreEnregistrements { get; private set; }

	/// <summary>Durée du dernier traitement, en ticks.</summary>
	public long? TempsExecution { get; private set; }

	/// <summary>Note la fin d'un traitement.</summary>
	public void Finished(int nombreEnregistrements, long tempsExecution)
	{
		NombreEnregistrements = nombreEnregistrements;
		TempsExecution = tempsExecution;
	}

	/// <summary>Lit les statistiques de la ligne.</summary>
	protected void LoadStatistiques(dynamic poco)
	{
		NombreEnregistrements = poco.NbEnr;
		TempsExecution = poco.TpsExec;
	}
}
