Namespace Lordaren.Progs.Objets.Security
	''' <summary>
	''' Enumère les différents sites d'exécution du logiciel.
	''' </summary>
	Public Enum SiteExecProg
		''' <summary>Site interne.</summary>
		Home

		''' <summary>Site CA67.</summary>
		CA67

		''' <summary>Site CA68.</summary>
		CA68

		''' <summary>Connexion VPN.</summary>
		VpnCrage

		''' <summary>
		''' Autre nom de VpnCrage, celui que SiteExecutionFinder emploie.
		''' </summary>
		VpnAlnofen = VpnCrage

		''' <summary>Réseau interne GDS67.</summary>
		Gds67

		''' <summary>Réseau interne GDS68.</summary>
		Gds68

		''' <summary>Site inconnu.</summary>
		Unknown

		''' <summary>Poste portable, sans site fixe.</summary>
		Portable
	End Enum
End Namespace
