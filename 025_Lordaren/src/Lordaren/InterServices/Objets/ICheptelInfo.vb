Namespace Lordaren.InterServices.Objets
	''' <summary>Fournit les propriétés nécessaires pour la récupération des espèces pour lesquels le cheptel est détenteur.</summary>
	Public Interface ICheptelInfo
		''' <summary>Retourne une valeur indiquant si un cheptel bovin existe orue vérifié.</summary>
		ReadOnly Property EstActifBovins() As Boolean

		''' <summary>Retourne une valeur indiquant si un cheptel ovin existe orue vérifié.</summary>
		ReadOnly Property EstActifOvins() As Boolean

		''' <summary>Retourne une valeur indiquant si un cheptel caprin existe orue vérifié.</summary>
		ReadOnly Property EstActifCaprins() As Boolean

		''' <summary>Retourne une valeur indiquant si un cheptel porcin existe orue vérifié.</summary>
		ReadOnly Property EstActifPorcins() As Boolean

		''' <summary>Retourne une valeur indiquant si un cheptel de volaille ou lapin existe orue vérifié.</summary>
		ReadOnly Property EstActifVolailleLapin() As Boolean

		''' <summary>Retourne une valeur indiquant si un cheptel piscicole existe orue vérifié.</summary>
		ReadOnly Property EstActifPisciculture() As Boolean

		''' <summary>Retourne une valeur indiquant si un cheptel apicole existe orue vérifié.</summary>
		ReadOnly Property EstActifApiculture() As Boolean

		''' <summary>Retourne une valeur indiquant si un cheptel équin existe orue vérifié.</summary>
		ReadOnly Property EstActifEquins() As Boolean

		''' <summary>Retourne la catégorie de tiers du tiers courant.</summary>
		ReadOnly Property Categorie() As String

		''' <summary>Retourne une valeur indiquant si le tiers courant bénéficie d'un passeport (du fait d'activité ou du PAC).</summary>
		ReadOnly Property EstFlaguePasseport() As Boolean
		' Herd characteristics read from the Belterex herd record (Belterex.InfoCheptel).
		ReadOnly Property EstAdherantHcp() As Boolean
		ReadOnly Property EstAdherantGds() As Boolean
		ReadOnly Property EstProducteurCommercial() As Boolean
		ReadOnly Property EstProducteurReproducteurs() As Boolean
		ReadOnly Property NaisseurBroutards() As Boolean
		ReadOnly Property CaprinLait() As Boolean
		ReadOnly Property CaprinViande() As Boolean
		ReadOnly Property OvinLait() As Boolean
		ReadOnly Property OvinViande() As Boolean
		ReadOnly Property Chevaux() As Boolean
		ReadOnly Property AvicultureCuniculture() As Boolean
		ReadOnly Property Pisciculture() As Boolean
		ReadOnly Property EstHabiliteN98() As Boolean
		ReadOnly Property EditerRecapitulatifFiscal() As Boolean
		ReadOnly Property EstHabiliteR2() As Boolean
		ReadOnly Property CodeAgentHabituel() As String
		ReadOnly Property TypeExploitation() As String
		ReadOnly Property TypeBoucleElectroniqueBovine() As String
	End Interface
End Namespace
