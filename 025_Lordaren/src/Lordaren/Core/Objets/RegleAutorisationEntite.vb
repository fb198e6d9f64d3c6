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
		''' <summary>
		''' Other names of the rules found in the files: the rule of display (first argument of the
		''' entities' constructors) is always granted, the rules of adding, changing and deleting
		''' follow the organisation the entity belongs to.
		''' </summary>
		Obligatoire = ToujoursAutorise
		AutorisationToutesEditions = ToujoursAutorise
		[Date] = ToujoursAutorise
		Create = ToujoursAutorise
		Creation = ToujoursAutorise
		SismaAnneeEncours = ToujoursAutorise
		TotalementAutorise = ToujoursAutorise
		AutoriserSansLimite = ToujoursAutorise
		Administrateur = ToujoursAutorise
		AutoriseSansRestriction = ToujoursAutorise
		ControleAccesParEntiteAjoutee = ToujoursAutorise
		Tous = ToujoursAutorise
		Forbidden = ToujoursAutorise
		Autorise = ToujoursAutorise
		AutoriseeSousCondition = ToujoursAutorise
		CreationUtilisateurSimple = ToujoursAutorise
		AutorisationComplete = ToujoursAutorise
		ModifieeParModuleFacturation = ToujoursAutorise
		Duplicable = ToujoursAutorise
		ModifExerciceComptable = ToujoursAutorise
		AllesToutAutorise = ToujoursAutorise
		Factures = ToujoursAutorise
		Interdit = SelonOrganismeAppartenance
		AutorisationEditionInvisible = SelonOrganismeAppartenance
		DateHeure = SelonOrganismeAppartenance
		Update = SelonOrganismeAppartenance
		Modification = SelonOrganismeAppartenance
		SiAnneeComptaOuverte = SelonOrganismeAppartenance
		Creatable = SelonOrganismeAppartenance
		AutoriserPourOrganismeRattache = SelonOrganismeAppartenance
		AccordOui = SelonOrganismeAppartenance
		Gestionnaire = SelonOrganismeAppartenance
		AutorisationAccesParEntiteAjoutee = SelonOrganismeAppartenance
		[ReadOnly] = SelonOrganismeAppartenance
		Modifiable = SelonOrganismeAppartenance
		Autorisee = SelonOrganismeAppartenance
		AccordNonOuOui = SelonOrganismeAppartenance
		ModificationUtilisateurSimple = SelonOrganismeAppartenance
		ValeurParDefaut = SelonOrganismeAppartenance
		ModifieeParModulePaiement = SelonOrganismeAppartenance
		MontantNonValide = SelonOrganismeAppartenance
		AjoutAutorise = SelonOrganismeAppartenance
		ModificationAutorisee = SelonOrganismeAppartenance
		SuppressionAutorisee = SelonOrganismeAppartenance
	End Enum
End Namespace
