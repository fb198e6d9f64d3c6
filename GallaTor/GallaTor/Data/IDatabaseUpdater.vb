Namespace GallaTor.Data

	''' <summary>
	''' Une étape de mise à jour du schéma d'une base, d'une version à la suivante.
	''' </summary>
	Public Interface IDatabaseUpdater
		ReadOnly Property VersionFrom As Integer
		ReadOnly Property VersionTo As Integer

		''' <summary>
		''' Versions minimales d'autres bases (par identifiant) que l'étape demande.
		''' </summary>
		ReadOnly Property NeighborDbRequirements As IDictionary(Of String, DBVersion)

		''' <summary>
		''' Applique l'étape dans une transaction ; en mode test, la transaction est annulée à la fin.
		''' </summary>
		Function UpdateDatabase(ByVal testOnly As Boolean) As Boolean
	End Interface

End Namespace
