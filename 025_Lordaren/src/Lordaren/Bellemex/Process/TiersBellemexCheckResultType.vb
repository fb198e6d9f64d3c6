Namespace Lordaren.Bellemex.Process
	''' <summary>
	''' Codes are grouped by hundreds: 1 for valid, 1xx for the enterprise, 2xx for the
	''' establishment, 3xx for the geographic location and 4xx for the location's links. Members
	''' without a value take the previous one plus one. For example, EntrepriseInactive = 101 makes
	''' EntrepriseCessation 108, EntrepriseBadSiren 113 and EtablissementBadNumagrit 216, and
	''' LieuGeographiqueCessation ends at 404. Inserting or reordering a member without an explicit
	''' value shifts every following code in its group. New members should keep within the hundred
	''' of their group and must not reuse a code that is already taken.
	''' </summary>
	Public Enum TiersBellemexCheckResultType
		''' <summary>Pas défini</summary>
		NotSet

		''' <summary>Le tiers est valide (il existe un tiers Bellemex correspondant)</summary>
		IsValid = 1

		' Entreprise
		''' <summary>L'entreprise liée au détenteur n'est pas active</summary>
		EntrepriseInactive = 101

		''' <summary>Le tiers Bellemex n'est pas lié à une entreprise</summary>
		EntrepriseNotLinked

		''' <summary>Le tiers Bellemex n'est lié à aucun détenteur</summary>
		EntrepriseNoDetenteurLinked

		''' <summary>Le tiers Bellemex est lié à un nombre de détenteurs incorrect</summary>
		EntrepriseIncorrectNumberOfDetenteurLinked

		''' <summary>Le tiers Bellemex est lié à un trop grand nombre de détenteurs</summary>
		EntrepriseToManyDetenteurLinked

		''' <summary>L'entreprise a une cessation juridique</summary>
		EntrepriseCessationJuridique

		''' <summary>L'entreprise a une cessation économique</summary>
		EntrepriseCessationEconomique

		''' <summary>L'entreprise a une cessation (quelconque)</summary>
		EntrepriseCessation

		' Numéro SIREN
		''' <summary>L'entreprise n'a pas de numéro SIREN</summary>
		TiersNoSiren = 111

		''' <summary>L'entreprise n'a pas de numéro SIREN</summary>
		EntrepriseNoSiren = 112

		''' <summary>L'entreprise n'a pas un numéro SIREN correct</summary>
		EntrepriseBadSiren

		' Numéro Numagrin
		''' <summary>L'entreprise n'a pas de numéro Numagrin</summary>
		TiersNoNumagrin = 114

		''' <summary>L'entreprise n'a pas de numéro Numagrin</summary>
		EntrepriseNoNumagrin = 115

		''' <summary>L'entreprise n'a pas un numéro Numagrin correct</summary>
		EntrepriseBadNumagrin

		' Etablissement
		''' <summary>L'entreprise n'a pas d'établissement</summary>
		EntrepriseNoEtablissement = 201

		''' <summary>L'entreprise n'a pas d'établissement actif</summary>
		EntrepriseNoEtablissementActif

		''' <summary>L'établissement a une cessation</summary>
		EtablissementCessation

		' Numéro Siret
		''' <summary>L'établissement n'a pas de numéro SIRET</summary>
		TiersNoSiret = 211

		''' <summary>L'établissement n'a pas de numéro SIRET</summary>
		EtablissementNoSiret = 212

		''' <summary>L'établissement n'a pas un numéro SIRET correct</summary>
		EtablissementBadSiret

		' Numéro Numagrit
		''' <summary>L'établissement n'a pas de numéro Numagrit</summary>
		TiersNoNumagrit = 214

		''' <summary>L'établissement n'a pas de numéro Numagrit</summary>
		EtablissementNoNumagrit = 215

		''' <summary>L'établissement n'a pas un numéro Numagrit correct</summary>
		EtablissementBadNumagrit

		' Lieu Géographique
		''' <summary>L'entreprise n'a pas de lieu géographique</summary>
		EtablissementNoLieuGeographique = 301

		''' <summary>L'établissement n'a pas de lieu géographique actif</summary>
		EtablissementNoLieuGeographiqueActif

		''' <summary>L'entreprise n'a pas de lieu géographique actif avec cheptel</summary>
		EtablissementNoLieuGeographiqueActifWithCheptel

		''' <summary>L'établissement a trop de lieux géographiques actifs avec cheptel</summary>
		EtablissementToManyLieuGeographiqueActifWithCheptel

		' Cessation
		''' <summary>Le lieu géographique n'est pas connecté à un établissement</summary>
		LieuGeographiqueNoEtablissement = 401

		''' <summary>Le lieu géographique n'est pas connecté à une entreprise</summary>
		LieuGeographiqueNoEnterprise

		''' <summary>Le lieu géographique n'est pas connecté à une entreprise correcte</summary>
		LieuGeographiqueNotCorrectEnterprise

		''' <summary>Le lieu géographique a une cessation</summary>
		LieuGeographiqueCessation
	End Enum
End Namespace
