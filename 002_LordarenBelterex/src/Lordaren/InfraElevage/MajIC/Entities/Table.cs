using Lordaren.InfraElevage.MajIC.StrongIds;

namespace Lordaren.InfraElevage.MajIC.Entities;

/// <summary>Table locale d'un élément, chargée ligne à ligne par sa procédure de chargement.</summary>
public sealed class Table : MajICEntity<TableId, Table>
{
	private Table(dynamic model)
	{
		LoadFromDb(model);
	}

	public string TitreTable { get; private set; }

	/// <summary>Clé de la base de la table locale (et de ses procédures).</summary>
	public string BDLocale { get; private set; }

	public string NomTableLocale { get; private set; }

	public string ProcedureChargement { get; private set; }

	public string ProcedureDebut { get; private set; }

	public string ProcedureFin { get; private set; }

	public ModeEffacement ModeEffacement { get; private set; }

	/// <summary>Clause WHERE des lignes effacées en mode <see cref="ModeEffacement.Select"/>.</summary>
	public string ConditionsEffacement { get; private set; }

	protected override TableId PopulateFromDb(dynamic poco, string typeName)
	{
		TitreTable = poco.TitreTable;
		BDLocale = poco.BDLocale;
		NomTableLocale = poco.NomTableLocale;
		ProcedureChargement = poco.ProcedureChargement;
		ProcedureDebut = poco.ProcedureDebut;
		ProcedureFin = poco.ProcedureFin;
		ModeEffacement = (ModeEffacement)poco.ModeEffacement;
		ConditionsEffacement = poco.ConditionsEffacement;
		LoadStatistiques(poco);
		return new TableId(poco.Id);
	}
}
