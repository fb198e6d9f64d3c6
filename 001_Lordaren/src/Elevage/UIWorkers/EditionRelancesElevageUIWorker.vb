Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References
Imports GallaTor.UI.Core

Namespace Elevage.UIWorkers

    ''' <summary>
    ''' Classe de travail permettant d'effectuer l'édition de relance
    ''' au formats PDF.
    ''' </summary>
    Public NotInheritable Class EditionRelancesElevageUIWorker
        Inherits BasePublipostageUIWorker
        Implements Core.UI.IEditionRelancesUIWorker

        ''' <summary>
        ''' Obtient l'objet d'édition.
        ''' </summary>
        ''' <value>Un objet représentant le <see cref="IBasePublipostage">publipostage</see>
        ''' actuellement chargé.</value>
        ''' <remarks>Cette propriété est utilisée par l'interface utilisateur pour définir la
        ''' propriété équivalente de la sous-interface (notamment pour le binding).</remarks>
        Public ReadOnly Property Publipostage As IBasePublipostage Implements Core.UI.IEditionRelancesUIWorker.Publipostage
            Get
                Return Me.InternalPublipostage
            End Get
        End Property

        ''' <summary>
        ''' Obtient la collection des objets métier sélectionnés pour l'édition ou les exports.
        ''' </summary>
        ''' <value>Un objet implémentant la collection des éléments sélectionnés pour l'édition en masse</value>
        ''' <remarks>Cette propriété est utilisée par l'interface utilisateur pour définir la
        ''' propriété équivalente de la sous-interface (notamment pour le binding).</remarks>
        Public ReadOnly Property Items As IEntityCollection Implements Core.UI.IEditionRelancesUIWorker.Items
            Get
                ' This screen binds to the reminder items, not to the untyped items used by the
                ' bulk and one-off workers.
                Return Me.InternalRelanceItems
            End Get
        End Property

        ''' <summary>
        ''' Obtient la collection des modèles d'éditions pour l'année et l'organisme fourni.
        ''' </summary>
        ''' <param name="an">Un objet représentant l'année pour laquelle rechercher les éditions.</param>
        ''' <param name="orga">Un objet implémentant <see cref="IOrganisme"/> pour lequel
        ''' rechercher les éditions.</param>
        ''' <returns>Une collection contenant les modèles d'édition recherchés</returns>
        Public Function LoadEditions(ByVal an As Annee, ByVal orga As InterServices.Objets.Organisme) As Object Implements Core.UI.IEditionRelancesUIWorker.LoadEditions
            ' The return is either the template Type (year or organisation missing) or a
            ' collection, so callers must test which one they received.
            If an Is Nothing Or orga Is Nothing Then Return GetType(Editions.ElevageModeleEdition)
            ' Only the third of the four flags is True, which selects the reminder template list.
            Dim colEditions As Editions.ElevageModeleEditionCollection = Editions.ElevageEditionsCatalogue.NewInstance.GetEditions(an, orga.IdOrganisme, False, False, True, False)
            ' A missing catalogue result also gives the Type rather than a collection.
            If colEditions Is Nothing Then Return GetType(Editions.ElevageModeleEdition)
            Dim q = From ed In colEditions Where ed.ShowInList Order By ed.Titre Select ed
            ' An empty filtered list gives an empty collection, not the Type.
            If q Is Nothing OrElse q.Any = False Then Return New Editions.ElevageModeleEditionCollection
            Return New Editions.ElevageModeleEditionCollection(q)
        End Function

        ''' <summary>
        ''' Exécute la recherche dans la collection des éléments à relancer.
        ''' </summary>
        ''' <param name="maxRecords">Le nombre maximal d'éléments à retourner dans la collection.</param>
        ''' <param name="nbJoursDernierEnvoi">Le nombre de jours minimum depuis le dernier envoi
        ''' pour à partir duquel relancer les tiers.</param>
        ''' <remarks>Cette méthode doit n'être appelée que par le PrésentationModel.
        ''' L'affichage de la collection résultante doit lui être bindé à la source des données
        ''' de la sous-interface.</remarks>
        Public Sub RechercheRelance(ByVal maxRecords As Integer, ByVal nbJoursDernierEnvoi As Integer) Implements Core.UI.IEditionRelancesUIWorker.RechercheRelance
            ' The loaded publipostage must implement IEditionRelance, and it must be loaded first
            ' or the call fails. Both limits are passed on unchecked, so any range check happens
            ' in RechercheRelance.
            DirectCast(MyBase.InternalPublipostage, IEditionRelance).RechercheRelance(maxRecords, nbJoursDernierEnvoi)
        End Sub

        ''' <summary>
        ''' Charge les informations de l'objet d'édition à partir des informations fournies.
        ''' </summary>
        ''' <param name="modele">Un objet représentant le modèle utilisé pour charger l'édition.</param>
        ''' <param name="an">Un objet représentant l'année en cours des données d'édition à charger.</param>
        Public Sub LoadPublipostage(ByVal modele As BaseModeleEdition, ByVal an As Annee) Implements Core.UI.IEditionRelancesUIWorker.LoadPublipostage
            Me.InternalLoadPublipostage(modele, an)
        End Sub

        ''' <summary>
        ''' Réinitialise le <see cref="IBasePublipostage">publipostage</see> associé à la classe de travail.
        ''' </summary>
        Public Sub ResetPublipostage() Implements Core.UI.IEditionRelancesUIWorker.ResetPublipostage
            Me.InternalResetPublipostage()
        End Sub

        ''' <summary>
        ''' Sélectionne toutes les lignes de la collection.
        ''' </summary>
        Public Sub SelectAll() Implements Core.UI.IEditionRelancesUIWorker.SelectAll
            Me.InternalSelectAll()
        End Sub

        ''' <summary>
        ''' Dés-sélectionne toutes les lignes de la collection.
        ''' </summary>
        Public Sub SelectNone() Implements Core.UI.IEditionRelancesUIWorker.SelectNone
            Me.InternalSelectNone()
        End Sub

    End Class

End Namespace
