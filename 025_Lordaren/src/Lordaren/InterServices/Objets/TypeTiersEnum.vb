Namespace Lordaren.InterServices.Objets
	''' <summary>
	''' Enumère les différents types de tiers de la Chambre d'Agriculture.
	''' </summary>
	Public Enum TypeTiersEnum
		''' <summary>Aucun type de tiers</summary>
		None

		''' <summary>Tiers de type Cheptel</summary>
		Cheptel

		''' <summary>Tiers de type Entrepreise, Etablissement ou LieuGeographique Bellemex</summary>
		EntrepriseBellemex

		''' <summary>Numéro de cheptel à l'ancien format, porté par plusieurs détenteurs successifs</summary>
		CheptelAncienFormat = 3

		''' <summary>
		''' None, Cheptel and EntrepriseBellemex are 0, 1 and 2, and TiersFilterMode reuses the
		''' latter two.
		''' </summary>
		CheptelOSVosgienne = 16
	End Enum
End Namespace
