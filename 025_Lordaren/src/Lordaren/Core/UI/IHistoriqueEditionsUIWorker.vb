Imports Lordaren.InterServices.Objets
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References

Namespace Lordaren.Core.UI
	''' <summary>Fournit les propriétés et méthodes nécessaires pour la gestion de l'historique des éditions de publipostage.</summary>
	Public Interface IHistoriqueEditionsUIWorker
		Inherits ICtlTiersSupport

		''' <summary>Retourne le publipostage contenant les tiers à éditer.</summary>
		ReadOnly Property Publipostage() As IBasePublipostage

		''' <summary>Charge un publipostage modèle afin d'y préparer et d'y insérer les tiers à éditer.</summary>
		''' <param name="editView">Edition à charger dans le publipostage.</param>
		Sub LoadPublipostage(ByVal editView As BaseEditHistoView)

		''' <summary>Redéfinit le publipostage à null.</summary>
		Sub ResetPublipostage()

		''' <summary>Retourne le document à rééditer.</summary>
		''' <param name="editView">Vue de l'historique de l'édition.</param>
		Sub Reedition(ByVal editView As BaseEditHistoView)

		''' <summary>Met à jour une édition.</summary>
		''' <param name="editView">Vue de l'historique de l'édition.</param>
		Function UpdateEdition(ByVal editView As BaseEditHistoView) As Boolean

		''' <summary>Recherche les éditions du tiers spécifié.</summary>
		''' <param name="ti">Tiers contenant les éditions.</param>
		''' <returns>Retourne une instance de <see cref="GallaTor.Objets.Core.IEntityCollection">IEntityCollection</see> de documents (clients, factures ou avoirs) liés au tiers spécifié et contenant leurs informations de publipostage.</returns>
		Function RechercheEditions(ByVal ti As Tiers)

	End Interface
End Namespace
