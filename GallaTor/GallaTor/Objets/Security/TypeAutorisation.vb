Namespace GallaTor.Objets.Security

	''' <summary>
	''' Permission asked for on a right. The six single flags match those of
	''' <see cref="IDroitAffecte"/>; the others are combinations, all of whose flags must be
	''' granted.
	''' </summary>
	<Flags>
	Public Enum TypeAutorisation
		Aucune = 0
		Acces = 1
		Visualisation = 2
		Execution = 4
		Ajout = 8
		Modification = 16
		Suppression = 32
		''' <summary>Access and view.</summary>
		Read = Acces Or Visualisation
		''' <summary>Add, change and delete.</summary>
		Write = Ajout Or Modification Or Suppression
		''' <summary>What an ordinary user of a program needs: access and execution.</summary>
		Utilisateur = Acces Or Execution
		''' <summary>Every flag.</summary>
		Total = Acces Or Visualisation Or Execution Or Ajout Or Modification Or Suppression
	End Enum

End Namespace
