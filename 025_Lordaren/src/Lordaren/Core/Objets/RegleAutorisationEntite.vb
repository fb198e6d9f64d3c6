Namespace Lordaren.Core.Objets
	''' <summary>
	''' Enumère les différentes règles pour autoriser l'utilisateur
	''' à modifier une entité.
	''' </summary>
	Public Enum RegleAutorisationEntite
		''' <summary>Valeur non définie (par défaut)</summary>
		NonDefini = 0

		''' <summary>
		''' Seulement autorisé si l'entité appartient à l'Organisme d'appartenance
		''' de l'utilisateur.
		''' </summary>
		''' <remarks>A utiliser qu'avec une entité <see cref="Lordaren.Core.Objets.IEntiteOrganisme">IEntiteOrganisme</see>
		''' </remarks>
		SelonOrganismeAppartenance

		''' <summary>
		''' Seulement autorisé si l'entité appartient à un Organisme auquel
		''' l'utilisateur a droit.
		''' </summary>
		''' <remarks>A utiliser qu'avec une entité <see cref="Lordaren.Core.Objets.IEntiteOrganismes">IEntiteOrganismes</see>
		''' </remarks>
		SelonOrganismesAutorises

		''' <summary>
		''' Toujours autorisé quel que soit les droits de l'utilisateur.
		''' </summary>
		ToujoursAutorise

		''' <summary>
		''' Jamais autorisé.
		''' </summary>
		JamaisAutorise
	End Enum
End Namespace
