Imports System.Collections.Generic
Imports Lordaren.InterServices.Objets
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References

Namespace Lordaren.Core.UI
	''' <summary>Fournit les propriétés et méthodes nécessaires pour la gestion de l'édition massive de publipostage.</summary>
	Public Interface IEditionMasseUIWorker
		''' <summary>Retourne une valeur indiquant si l'affichage de l'état du mailing est disponible.</summary>
		ReadOnly Property ShowSuiviReponse() As Boolean

		''' <summary>Retourne une valeur indiquant si l'affichage des champs de sélection d'un type d'élevage bovin est disponible.</summary>
		ReadOnly Property ShowTypeElevageBovinPanel() As Boolean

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
		Function LoadEditions(ByVal an As Annee, ByVal orga As Organisme) As IEnumerable(Of BaseModeleEdition)

		''' <summary>Charge un publipostage modèle afin d'y préparer et d'y insérer les tiers à éditer.</summary>
		''' <param name="modele">Modèle d'édition.</param>
		''' <param name="an">Année de l'édition.</param>
		Sub LoadPublipostage(ByVal modele As BaseModeleEdition, ByVal an As Annee)

		''' <summary>Redéfinit le publipostage à null.</summary>
		Sub ResetPublipostage()

		''' <summary>Recherche les documents selon les paramètres fournis.</summary>
		''' <param name="iMaxElements">Nombre maximum d'éléments retournés (0 pour aucune limite).</param>
		''' <param name="departement">Département de recherche.</param>
		''' <param name="bElevHcp">Définit si la recherche inclut les éleveurs de HCP.</param>
		''' <param name="bElevCpl">Définit si la recherche inclut les éleveurs de CPL.</param>
		''' <param name="bElevCpv">Définit si la recherche inclut les éleveurs de CPV.</param>
		''' <param name="bElevCplv">Définit si la recherche inclut les éleveurs de CPLV</param>
		''' <exception cref="ArgumentNullException"><paramref name="departement" /> est null.</exception>
		Sub RechercherMasse(ByVal iMaxElements As Integer, ByVal departement As Departement, ByVal bElevHcp As Boolean, ByVal bElevCpl As Boolean, ByVal bElevCpv As Boolean, ByVal bElevCplv As Boolean)

		''' <summary>Coche les documents sélectionnés dans une édition de mise à jour.</summary>
		Sub SelectAll()

		''' <summary>Décoche les documents sélectionnés dans une édition de mise à jour.</summary>
		Sub SelectNone()

	End Interface
End Namespace
