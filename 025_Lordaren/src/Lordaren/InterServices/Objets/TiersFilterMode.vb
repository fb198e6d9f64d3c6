Namespace Lordaren.InterServices.Objets
	''' <summary>Enumère les différents modes de sélection d'un tiers.</summary>
	Public Enum TiersFilterMode
		''' <summary>Aucun mode de sélection.</summary>
		NonDefini = 0
		None = NonDefini

		''' <summary>Sélection uniquement les tiers de type cheptel.</summary>
		OnlyCheptel = TypeTiersEnum.Cheptel
		Cheptel = OnlyCheptel
		' The name the invoicing history screen uses for the herd holders.
		TiersSurPeriode = OnlyCheptel
		TiersIsCheptelOnly = OnlyCheptel

		''' <summary>Sélection uniquement les tiers de type Bellemex.</summary>
		OnlyBellemex = TypeTiersEnum.EntrepriseBellemex
		EntreprisesAgricoles = OnlyBellemex

		''' <summary>Sélection les tiers de type cheptel ou Bellemex.</summary>
		CheptelOrBellemex = 10
		EntreprisesAgricolesEtCheptel = CheptelOrBellemex

		''' <summary>Sélection les trois types de tiers.</summary>
		All = 99
	End Enum
End Namespace
