using Lordaren.InfraElevage.MajIC.StrongIds;

namespace Lordaren.InfraElevage.MajIC.Entities;

/// <summary>Élément de l'infocentre : des tables rechargées ensemble, entre deux procédures facultatives.</summary>
public sealed class Element : MajICEntity<ElementId, Element>
{
	private Element(dynamic model)
	{
		LoadFromDb(model);
	}

	public string TitreElement { get; private set; }

	public ModeRechargement ModeRechargement { get; private set; }

	/// <summary>Procédure exécutée avant les tables (vide : aucune), dans la base <see cref="BDProcedureDebut"/>.</summary>
	public string ProcedureDebut { get; private set; }

	public string BDProcedureDebut { get; private set; }

	/// <summary>Procédure exécutée après les tables (vide : aucune), dans la base <see cref="BDProcedureFin"/>.</summary>
	public string ProcedureFin { get; private set; }

	public string BDProcedureFin { get; private set; }

	protected override ElementId PopulateFromDb(dynamic poco, string typeName)
	{
		TitreElement = poco.TitreElement;
		ModeRechargement = (ModeRechargement)poco.ModeRechargement;
		ProcedureDebut = poco.ProcedureDebut;
		BDProcedureDebut = poco.BDProcedureDebut;
		ProcedureFin = poco.ProcedureFin;
		BDProcedureFin = poco.BDProcedureFin;
		LoadStatistiques(poco);
		return new ElementId(poco.Id);
	}
}
