namespace Lordaren.InfraElevage.MajIC;

/// <summary>Infocentre lu par une instruction (valeurs de majic.INSTRUCTIONS.CodeConnexion).</summary>
public enum ConnexionRechargement
{
	None = 0,

	Gds68 = 3,

	Ede67 = 4,

	Ede68 = 5,

	/// <summary>Infocentre de l'OS Vosgienne.</summary>
	Vg = 6,

	/// <summary>Infocentre complémentaire, copie locale dans la base Elevage.</summary>
	IcMiroir = 7,

	Gds67 = 8,

	Ede52 = 9,

	Ede3C = 10
}
