Namespace Lordaren.InterServices.Objets
	''' <summary>Enumère les différent mode de recherche des fichiers Muse.</summary>
	Public Enum ModeFichierTiersMuse
		''' <summary>Mode non défini.</summary>
		NonDefini

		''' <summary>Fichier Muse 24.</summary>
		TiersFiche24

		''' <summary>Fichier Muse 30.</summary>
		TiersFiche30
		' The name the MUSE export uses for the current (fiche 30) layout.
		MuseClassique = TiersFiche30
	End Enum
End Namespace
