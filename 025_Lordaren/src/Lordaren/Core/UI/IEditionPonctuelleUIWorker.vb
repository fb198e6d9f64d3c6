Imports Lordaren.InterServices.Objets
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References

Namespace Lordaren.Core.UI
	''' <summary>Fournit les propriétés et méthodes nécessaires pour la gestion de l'édition ponctuelle de publipostage.</summary>
	Public Interface IEditionPonctuelleUIWorker
		Inherits ICtlTiersSupport

		''' <summary>Retourne une valeur indiquant si l'affichage de l'état du mailing est disponible.</summary>
		ReadOnly Property ShowSuiviReponse() As Boolean

		''' <summary>Retourne le publipostage contenant les tiers à éditer.</summary>
		ReadOnly Property Publipostage() As IBasePublipostage

		''' <summary>
		''' Retourne la collection d'informations de publipostage pour l'ensemble
		''' des tiers trouvés.
		''' </summary>
		''' <returns>Une instance de <see cref="IEntityCollection">IEntityCollection</see> représentant
		''' la liste de tiers à éditer.</returns>
		ReadOnly Property Items() As IEntityCollection

		''' <summary>Charge la liste des éditions suivant leur année et leur organisme.</summary>
		''' <param name="an">Année d'édition.</param>
		''' <param name="orga">Organisme concerné.</param>
		''' <returns>Liste des éditions.</returns>
		Function LoadEditions(ByVal an As Annee, ByVal orga As Organisme)

		''' <summary>Charge un publipostage modèle afin d'y préparer et d'y insérer les tiers à éditer.</summary>
		''' <param name="modele">Modèle d'édition.</param>
		''' <param name="an">Année de l'édition.</param>
		Sub LoadPublipostage(ByVal modele As BaseModeleEdition, ByVal an As Annee)

		''' <summary>Redéfinit le publipostage à null.</summary>
		Sub ResetPublipostage()

		''' <summary>Ajoute le tiers spécifié à la collection à éditer.</summary>
		''' <param name="entity">Tiers à ajouter</param>
		Sub Ajouter(ByVal entity As Tiers)

		''' <summary>Retire le tiers spécifié de la collection à éditer.</summary>
		''' <param name="entity">Tiers à retirer.</param>
		Sub Supprimer(ByVal entity As Tiers)

		''' <summary>Coche les documents sélectionnés dans une édition de mise à jour.</summary>
		Sub SelectAll()

		''' <summary>Décoche les documents sélectionnés dans une édition de mise à jour.</summary>
		Sub SelectNone()

	End Interface
End Namespace
