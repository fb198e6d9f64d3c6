Namespace Lordaren.Bellemex.Process
	''' <summary>
	''' Enumère les différents modes de rechargement de la base Bellemex.
	''' </summary>
	Public Enum ModeRechargementBellemex
		''' <summary>
		''' Mode non défini.
		''' </summary>
		NonDefini

		''' <summary>
		''' Recharge complet de toutes les tables.
		''' </summary>
		Complet

		''' <summary>
		''' Recharge différentiel des tables Bellemex.
		''' </summary>
		Differentiel
	End Enum
End Namespace
