namespace Lordaren.ReloadProcess.Bellemex;

/// <summary>
/// Résultat du contrôle d'un tiers par rapport à BELLEMEX. Les codes sont ceux des anomalies enregistrées
/// (ipg.ANO_CHEP_BELLEMEX.CodeAnomalie), les mêmes que ceux du contrôle de Lordaren.Bellemex.Process.
/// </summary>
public enum TiersBellemexCheckResultType
{
	NonDefini = 0,

	TiersValide = 1,

	/// <summary>Le tiers n'a pas pu être chargé.</summary>
	TiersInconnu = 2,

	// Entreprise
	CodeBellemexDesactive = 101,
	TiersSansCodeBellemex = 102,
	TiersSansNumeroDetenteur = 103,
	NumeroDetenteurImprevu = 104,
	DetenteurDoublon = 105,

	// SIREN et NUMAGRIN
	SirenBellemex = 111,
	PasDeSirenBellemex = 112,
	MauvaisSirenBellemex = 113,
	NumagrinBellemex = 114,
	PasDeNumagrinBellemex = 115,
	MauvaisNumagrinBellemex = 116,

	// Établissements
	AucunEtablissement = 201,
	AucunEtablissementActif = 202,

	// SIRET et NUMAGRIT
	SiretBellemex = 211,
	PasDeSiretBellemex = 212,
	MauvaisSiretBellemex = 213,
	NumagritBellemex = 214,
	PasDeNumagritBellemex = 215,
	MauvaisNumagritBellemex = 216,

	// Lieux géographiques
	AucunLieuGeographique = 301,
	AucunLieuGeographiqueActif = 302,
	LieuGeographiqueActifNonTrouve = 303,
	LieuGeographiqueActifDoublon = 304,

	// Rattachements du lieu géographique
	EtablissementInconnu = 401,
	EntrepriseInconnue = 402,
	MauvaiseEntrepriseBellemex = 403
}
