Namespace Lordaren.InterServices.Objets
	''' <summary>
	''' Enumère les différents types de tiers de la Chambre d'Agriculture.
	''' </summary>
	Public Enum TypeTiersEnum
		''' <summary>Aucun type de tiers</summary>
		None
		' The name the tiers selectors use for the same "no type chosen" state.
		Inconnu = None

		''' <summary>Tiers de type Cheptel</summary>
		Cheptel
		' The name Belterex herd identifiers use for the same type.
		Cheptels_Service_Elevage = Cheptel

		''' <summary>Tiers de type Entrepreise, Etablissement ou LieuGeographique Bellemex</summary>
		EntrepriseBellemex
		' The name the tiers selectors use for the same type (header "E").
		EntrepriseAgricole = EntrepriseBellemex

		''' <summary>Numéro de cheptel à l'ancien format, porté par plusieurs détenteurs successifs</summary>
		CheptelAncienFormat = 3
		Ancien = CheptelAncienFormat

		''' <summary>
		''' None, Cheptel and EntrepriseBellemex are 0, 1 and 2, and TiersFilterMode reuses the
		''' latter two.
		''' </summary>
		CheptelOSVosgienne = 16
	End Enum
End Namespace
