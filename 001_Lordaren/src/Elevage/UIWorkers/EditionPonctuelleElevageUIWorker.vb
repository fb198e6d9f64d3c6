Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References
Imports GallaTor.UI.Core
Imports Lordaren.Elevage.Objets.Belterex

Namespace Elevage.UIWorkers

    ''' <summary>
    ''' Classe de travail permettant d'effectuer l'édition ponctuelle
    ''' au formats PDF et Excel.
    ''' </summary>
    Public NotInheritable Class EditionPonctuelleElevageUIWorker
        Inherits BasePublipostageUIWorker
        Implements Core.UI.IEditionPonctuelleUIWorker

        ''' <summary>
        ''' Obtient une valeur indiquant si les options de suivi des
        ''' réponses sont affichées par l'interface utilisateur.
        ''' </summary>
        ''' <value><c>True</c> pour afficher les options de suivi des
        ''' réponses, sinon <c>False</c>.</value>
        Public ReadOnly Property ShowSuiviReponse As Boolean Implements Core.UI.IEditionPonctuelleUIWorker.ShowSuiviReponse
            Get
                Return True
            End Get
        End Property

        ''' <summary>
        ''' Obtient le <see cref="InterServices.Objets.TypeTiersEnum"/> par défaut à rechercher.
        ''' </summary>
        ''' <value>La valeur <see cref="InterServices.Objets.TypeTiersEnum.Cheptel"/>.</value>
        Public ReadOnly Property TypeTiersDefaut As InterServices.Objets.TypeTiersEnum Implements Core.UI.IEditionPonctuelleUIWorker.TypeTiersDefaut
            Get
                Return InterServices.Objets.TypeTiersEnum.Cheptel
            End Get
        End Property

        ''' <summary>
        ''' Obtient le <see cref="InterServices.Objets.TiersFilterMode">Filtre des types de tiers</see>
        ''' autorisés pour la recherche ponctuelle.
        ''' </summary>
        ''' <value>Les autorisations dépendent du <see cref="InterServices.Objets.TypeTiersEnum.Cheptel"/> seul.</value>
        Public ReadOnly Property AllowedTiers As InterServices.Objets.TiersFilterMode Implements Core.UI.IEditionPonctuelleUIWorker.AllowedTiers
            Get
                Return InterServices.Objets.TiersFilterMode.TiersIsCheptelOnly
            End Get
        End Property

        ''' <summary>
        ''' Obtient une valeur indiquant si la champ de sélection du <see cref="Annee"/> de publipostage est disponible.
        ''' </summary>
        ''' <value><c>True</c> si les cheptels des années autre que <see cref="Annee.Annee_en_cours"/> sont accessibles
        ''' par l'application, sinon <c>False</c>.</value>
        Public ReadOnly Property NumTiersEnabled As Boolean Implements Core.UI.IEditionPonctuelleUIWorker.NumTiersEnabled
            Get
                ' Always True, so the field is offered whatever the selected year.
                Return True
            End Get
        End Property

        ''' <summary>
        ''' Obtient l'objet d'édition.
        ''' </summary>
        ''' <value>Un objet représentant le <see cref="IBasePublipostage">publipostage</see>
        ''' actuellement chargé.</value>
        ''' <remarks>Cette propriété est utilisée par l'interface utilisateur pour définir la
        ''' propriété équivalente de la sous-interface (notamment pour le binding).</remarks>
        Public ReadOnly Property Publipostage As IBasePublipostage Implements Core.UI.IEditionPonctuelleUIWorker.Publipostage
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
        Public ReadOnly Property Items As IEntityCollection Implements Core.UI.IEditionPonctuelleUIWorker.Items
            Get
                Return Me.InternalUntypedItems
            End Get
        End Property

        ''' <summary>
        ''' Obtient la collection des modèles d'éditions pour l'année et l'organisme fourni.
        ''' </summary>
        ''' <param name="an">Un objet représentant l'année pour laquelle rechercher les éditions.</param>
        ''' <param name="orga">Un objet implémentant <see cref="IOrganisme"/> pour lequel
        ''' rechercher les éditions.</param>
        ''' <returns>Une collection contenant les modèles d'édition recherchés</returns>
        Public Function LoadEditions(ByVal an As Annee, ByVal orga As InterServices.Objets.Organisme) As Object Implements Core.UI.IEditionPonctuelleUIWorker.LoadEditions
            ' The return is Object because it is either the template Type or a collection. The
            ' Type comes back when the year or organisation is missing, or when the catalogue
            ' gives Nothing, so callers must test which one they received.
            If an Is Nothing Or orga Is Nothing Then Return GetType(Editions.ElevageModeleEdition)
            ' Only the second of the four flags is True, which selects the one-off template list.
            Dim colEditions As Editions.ElevageModeleEditionCollection = Editions.ElevageEditionsCatalogue.NewInstance.GetEditions(an, orga.IdOrganisme, False, True, False, False)
            If colEditions Is Nothing Then Return GetType(Editions.ElevageModeleEdition)
            Dim q = From ed In colEditions Where ed.ShowInList Order By ed.Titre Select ed
            ' An empty filtered list gives an empty collection, not the Type returned above.
            If q Is Nothing OrElse q.Any = False Then Return New Editions.ElevageModeleEditionCollection
            Return New Editions.ElevageModeleEditionCollection(q)
        End Function

        ''' <summary>
        ''' Charge les informations de l'objet d'édition à partir des informations fournies.
        ''' </summary>
        ''' <param name="modele">Un objet représentant le modèle utilisé pour charger l'édition.</param>
        ''' <param name="an">Un objet représentant l'année en cours des données d'édition à charger.</param>
        Public Sub LoadPublipostage(ByVal modele As BaseModeleEdition, ByVal an As Annee) Implements Core.UI.IEditionPonctuelleUIWorker.LoadPublipostage
            Me.InternalLoadPublipostage(modele, an)
        End Sub

        ''' <summary>
        ''' Réinitialise le <see cref="IBasePublipostage">publipostage</see> associé à la classe de travail.
        ''' </summary>
        Public Sub ResetPublipostage() Implements Core.UI.IEditionPonctuelleUIWorker.ResetPublipostage
            Me.InternalResetPublipostage()
        End Sub

        ''' <summary>
        ''' Ajoute l'entité spécifiée au <see cref="ICollection(Of T)">jeu d'éléments à l'édition</see>.
        ''' </summary>
        ''' <param name="entity">Un objet implémentant l'interface <see cref="InterServices.Objets.Tiers"/> à ajouter.</param>
        Public Sub Ajouter(ByVal entity As InterServices.Objets.Tiers) Implements Core.UI.IEditionPonctuelleUIWorker.Ajouter
            If entity IsNot Nothing Then
                ' The selected Tiers is reloaded as a Cheptel from its NumeroTiers. If Load gives
                ' Nothing, nothing is added and no error is raised.
                Dim monCheptel As Cheptel = Cheptel.Load(New IdentifiantCheptel(entity.NumeroTiers))
                If monCheptel IsNot Nothing Then
                    ' The loaded publipostage must implement IEditionPonctuelle(Of Cheptel), or
                    ' this cast throws.
                    DirectCast(MyBase.InternalPublipostage, IEditionPonctuelle(Of Cheptel)).AjouterElement(monCheptel)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Supprime l'entité spécifiée du <see cref="ICollection(Of T)">jeu d'éléments à l'édition</see>.
        ''' </summary>
        ''' <param name="entity">Un objet implémentant l'interface <see cref="InterServices.Objets.Tiers"/> à supprimer.</param>
        Public Sub Supprimer(ByVal entity As InterServices.Objets.Tiers) Implements Core.UI.IEditionPonctuelleUIWorker.Supprimer
            If entity IsNot Nothing Then
                ' Unlike Ajouter, nothing is reloaded here: the entity itself must already be a
                ' Cheptel at run time. A Tiers of any other runtime type makes DirectCast throw
                ' InvalidCastException.
                Dim monCheptel As Cheptel = DirectCast(entity, Cheptel)
                DirectCast(MyBase.InternalPublipostage, IEditionPonctuelle(Of Cheptel)).SupprimerElement(monCheptel)
            End If
        End Sub

        ''' <summary>
        ''' Sélectionne toutes les lignes de la collection.
        ''' </summary>
        Public Sub SelectAll() Implements Core.UI.IEditionPonctuelleUIWorker.SelectAll
            Me.InternalSelectAll()
        End Sub

        ''' <summary>
        ''' Dés-sélectionne toutes les lignes de la collection.
        ''' </summary>
        Public Sub SelectNone() Implements Core.UI.IEditionPonctuelleUIWorker.SelectNone
            Me.InternalSelectNone()
        End Sub

    End Class

End Namespace
