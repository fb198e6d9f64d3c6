Imports System.Xml.Serialization

Namespace Lordaren.ComptaMuse.Data
	''' <summary>Enumère les différents types de requêtes MUSE pouvant être émisent.</summary>
	Public Enum TypeComptaMuse
		''' <summary>Type non-défini.</summary>
		NonDefini

		''' <summary>Factures de l'ACC (Arrondie Cent Centimes)</summary>
		Caia = 11

		''' <summary>Factures de la Chambre d'Agriculture - Site Mundolsheim (ARC : Arrondie Centimes)</summary>
		CA67 = 1

		''' <summary>Factures de la Chambre Régionale d'Agriculture - Site Sarrebourg (ARE : Arrondie Euros)</summary>
		Cra = 2

		''' <summary>Factures de la Chambre Régionale d'Agriculture - Site Colmar (ARC :Arrondie Centimes)</summary>
		Cara = 3

		''' <summary>Factures archivées de la Chambre d'Agriculture - Site Mundolsheim (ARC : Arrondie Centimes)</summary>
		CA67Archive = 4

		''' <summary>Factures archivées de la Chambre Régionale d'Agriculture - Site Sarrebourg (ARE : Arrondie Euros)</summary>
		CraArchive = 5

		''' <summary>Factures archivées de la Chambre Régionale d'Agriculture - Site Colmar (ARC : Arrondie Centimes)</summary>
		CaraArchive = 98

		''' <summary>Factures archivées de l'ACC (ARE : Arrondie Euros)</summary>
		CaiaArchive = 99

		''' <summary>Gestion manuelle de MUSE.</summary>
		ModeManuel = 100
	End Enum
End Namespace
