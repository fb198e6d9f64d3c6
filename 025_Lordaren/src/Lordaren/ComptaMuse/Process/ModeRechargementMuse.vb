Namespace Lordaren.ComptaMuse.Process
	''' <summary>
	''' Enumère les différents modes de rechargement de la base Muse.
	''' </summary>
	Public Enum ModeRechargementMuse
		''' <summary>
		''' Mode non défini.
		''' </summary>
		NonDefini

		''' <summary>
		''' Autre nom de NonDefini, celui que MuseLoader emploie.
		''' </summary>
		None = NonDefini

		''' <summary>
		''' Recharge complet de toutes les tables.
		''' </summary>
		Complet

		''' <summary>
		''' Recharge différentiel des tables de factures actives.
		''' </summary>
		Differentiel
	End Enum
End Namespace
