using Lordaren.InfraElevage.MajIC.StrongIds;

namespace Lordaren.InfraElevage.MajIC.Entities;

/// <summary>Requête lue sur un infocentre, dont chaque ligne est passée à la procédure de chargement de sa table.</summary>
public sealed class Instruction : MajICEntity<InstructionId, Instruction>
{
	private Instruction(dynamic model)
	{
		LoadFromDb(model);
	}

	public ConnexionRechargement DbConnexion { get; private set; }

	public string SqlText { get; private set; }

	/// <summary>Délai de la requête, en secondes.</summary>
	public int TimeOut { get; private set; }

	/// <summary>Vrai pour passer aussi <see cref="Departement"/> à la procédure de chargement.</summary>
	public bool AvecDepartement { get; private set; }

	public string Departement { get; private set; }

	protected override InstructionId PopulateFromDb(dynamic poco, string typeName)
	{
		DbConnexion = (ConnexionRechargement)poco.CdConnexion;
		SqlText = poco.SqlText;
		TimeOut = poco.TimeOut;
		AvecDepartement = poco.AvecDepartement;
		Departement = poco.Departement;
		LoadStatistiques(poco);
		return new InstructionId(poco.Id);
	}
}
