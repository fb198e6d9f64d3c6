Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References
Imports GallaTor.UI.Core

Namespace Elevage.UIWorkers

    ''' <summary>
    ''' Classe de travail permettant d'effectuer l'édition en masse au format PDF.
    ''' </summary>
    Public NotInheritable Class EditionMasseElevageUIWorker
        Inherits BasePublipostageUIWorker
        Implements Core.UI.IEditionMasseUIWorker

        ''' <summary>
        ''' Obtient une valeur indiquant si les options de suivi des
        ''' réponses sont affichées par l'interface utilisateur.
        ''' </summary>
        ''' <value><c>True</c> pour afficher les options de suivi des
        ''' réponses, sinon <c>False</c>.</value>
        Public ReadOnly Property ShowSuiviReponse As Boolean Implements Core.UI.IEditionMasseUIWorker.ShowSuiviReponse
            Get
                Return True
            End Get
        End Property

        ''' <summary>
        ''' Obtient une valeur indiquant si les options de filtres par
        ''' type d'élevage bovin sont affichées par l'interface utilisateur.
        ''' </summary>
        ''' <value><c>True</c> pour afficher les options de filtres par
        ''' type d'élevage bovin, sinon <c>False</c>.</value>
        Public ReadOnly Property ShowTypeElevageBovinPanel As Boolean Implements Core.UI.IEditionMasseUIWorker.ShowTypeElevageBovinPanel
            Get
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
        Public ReadOnly Property Publipostage As IBasePublipostage Implements Core.UI.IEditionMasseUIWorker.Publipostage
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
        Public ReadOnly Property Items As IEntityCollection Implements Core.UI.IEditionMasseUIWorker.Items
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
        Public Function LoadEditions(ByVal an As Annee, ByVal orga As InterServices.Objets.Organisme) As IEnumerable(Of BaseModeleEdition) Implements Core.UI.IEditionMasseUIWorker.LoadEditions
            ' Unlike the other workers, this one returns Nothing when the year or organisation is
            ' missing. Callers must handle a null result.
            If an Is Nothing Or orga Is Nothing Then Return Nothing
            ' Only the first of the four Boolean flags is True here. The one-off, reminder and
            ' reply workers each set a different one, so each screen gets its own template list.
            Dim colEditions As Editions.ElevageModeleEditionCollection = Editions.ElevageEditionsCatalogue.NewInstance.GetEditions(an, orga.IdOrganisme, True, False, False, False)
            ' A missing catalogue result also gives Nothing rather than an empty collection.
            If colEditions Is Nothing Then Return Nothing
            ' Templates with ShowInList False are dropped, and the rest are sorted by Titre for
            ' display.
            Dim q = From ed In colEditions Where ed.ShowInList Order By ed.Titre Select ed
            ' When no template is left, a new empty collection is returned, so the list binds to
            ' something empty rather than to Nothing.
            If q Is Nothing OrElse q.Any = False Then Return New Editions.ElevageModeleEditionCollection
            Return New Editions.ElevageModeleEditionCollection(q)
        End Function

        ''' <summary>
        ''' Charge les informations de l'objet d'édition à partir des informations fournies.
        ''' </summary>
        ''' <param name="modele">Un objet représentant le modèle utilisé pour charger l'édition.</param>
        ''' <param name="an">Un objet représentant l'année en cours des données d'édition à charger.</param>
        Public Sub LoadPublipostage(ByVal modele As BaseModeleEdition, ByVal an As Annee) Implements Core.UI.IEditionMasseUIWorker.LoadPublipostage
            Me.InternalLoadPublipostage(modele, an)
        End Sub

        ''' <summary>
        ''' Réinitialise le <see cref="IBasePublipostage">publipostage</see> associé à la classe de travail.
        ''' </summary>
        Public Sub ResetPublipostage() Implements Core.UI.IEditionMasseUIWorker.ResetPublipostage
            Me.InternalResetPublipostage()
        End Sub

        ''' <summary>
        ''' Fills the loaded publipostage with the bulk search results. LoadPublipostage must have
        ''' run first: with no publipostage loaded, the cast gives Nothing and the call throws
        ''' NullReferenceException.
        ''' </summary>
        Public Sub RechercherMasse(ByVal iMaxElements As Integer,
                                   ByVal departement As Departement,
                                   ByVal bElevHcp As Boolean,
                                   ByVal bElevCpl As Boolean,
                                   ByVal bElevCpv As Boolean,
                                   ByVal bElevCplv As Boolean) Implements Core.UI.IEditionMasseUIWorker.RechercherMasse
            ' The loaded publipostage must implement Editions.IEditionMasseElevage. All six
            ' arguments are passed through unchanged, in the same order.
            DirectCast(MyBase.InternalPublipostage, Editions.IEditionMasseElevage). _
                RechercheEditMasse(iMaxElements, departement, bElevHcp, bElevCpl, bElevCpv, bElevCplv)
        End Sub

        ''' <summary>
        ''' Sélectionne toutes les lignes de la collection.
        ''' </summary>
        Public Sub SelectAll() Implements Core.UI.IEditionMasseUIWorker.SelectAll
            Me.InternalSelectAll()
        End Sub

        ''' <summary>
        ''' Dés-sélectionne toutes les lignes de la collection.
        ''' </summary>
        Public Sub SelectNone() Implements Core.UI.IEditionMasseUIWorker.SelectNone
            Me.InternalSelectNone()
        End Sub

    End Class

End Namespace
