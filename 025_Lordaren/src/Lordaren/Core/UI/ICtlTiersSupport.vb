Imports Lordaren.InterServices.Objets

Namespace Lordaren.Core.UI
	''' <summary>Fournit les propriétés devant être implementées pour le support de la recherche de tiers.</summary>
	Public Interface ICtlTiersSupport

		''' <summary>Retourne le type de tiers (valeur par défaut).</summary>
		ReadOnly Property TypeTiersDefaut() As TypeTiersEnum

		''' <summary>Retourne une valeur indiquant le(s) mode(s) de sélection autorisé(s).</summary>
		ReadOnly Property AllowedTiers() As TiersFilterMode

		''' <summary>Retourne un boolean indiquant si le champ numéro de tiers est disponible pour la saisie.</summary>
		ReadOnly Property NumTiersEnabled() As Boolean

	End Interface
End Namespace
