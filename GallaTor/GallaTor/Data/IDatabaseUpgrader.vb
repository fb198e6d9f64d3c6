Namespace GallaTor.Data

	''' <summary>
	''' Mène une base de sa version actuelle à la version que demande le programme, étape par étape
	''' (voir <see cref="IDatabaseUpdater"/>), et en donne l'état à afficher. Ses événements relaient
	''' ceux du worker de la base.
	''' </summary>
	Public Interface IDatabaseUpgrader
		Inherits IDataProcesssingEvents

		''' <summary>
		''' Identifiant de la base (clé de <see cref="DBVersionDictionary"/>).
		''' </summary>
		ReadOnly Property DatabaseUniqueID As String
		ReadOnly Property Libelle As String

		''' <summary>
		''' Version lue dans la base, Nothing si elle est injoignable.
		''' </summary>
		ReadOnly Property CurrentDatabaseVersion As DBVersion
		ReadOnly Property LibelleCurrentDatabaseVersion As String

		''' <summary>
		''' Version du schéma que demande le programme.
		''' </summary>
		ReadOnly Property LibelleCurrentLibraryVersion As String

		''' <summary>
		''' Ce que <see cref="UpdateDatabase"/> ferait.
		''' </summary>
		ReadOnly Property Action As String

		''' <summary>
		''' Versions des autres bases que demandent les étapes restantes.
		''' </summary>
		ReadOnly Property LibelleNeighborDbRequirements As String
		ReadOnly Property NeedUpdate As Boolean

		''' <summary>
		''' Vrai quand la prochaine étape peut être jouée (les bases voisines ont la version qu'elle demande).
		''' </summary>
		ReadOnly Property CanRunUpdate As Boolean

		''' <summary>
		''' Joue les étapes tant qu'elles peuvent l'être ; en mode test, joue la prochaine étape puis l'annule.
		''' Rend False à la première étape en échec.
		''' </summary>
		Function UpdateDatabase(ByVal testOnly As Boolean) As Boolean

		ReadOnly Property SupportsModuleCheck As Boolean

		''' <summary>
		''' Vérifie que les modules stockés (procédures, vues, fonctions, déclencheurs) se compilent
		''' encore ; le résultat est dans ModuleCheckOkText et ModuleCheckErrorText.
		''' </summary>
		Sub CheckModules()
		ReadOnly Property ModuleCheckOkText As String
		ReadOnly Property ModuleCheckErrorText As String
	End Interface

End Namespace
