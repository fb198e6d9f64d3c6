Imports GallaTor.Objets.Editions
Imports GallaTor.UI.Core

Namespace Elevage.UIWorkers

    ''' <summary>
    ''' Classe de travail permettant de consulter les éditions enregistrées dans la base de données.
    ''' </summary>
    Public NotInheritable Class HistoriqueEditionsElevageUIWorker
        Inherits BasePublipostageUIWorker
        Implements Core.UI.IHistoriqueEditionsUIWorker

        ''' <summary>
        ''' Obtient l'objet d'édition.
        ''' </summary>
        ''' <value>Un objet représentant le <see cref="IBasePublipostage">publipostage</see>
        ''' actuellement chargé.</value>
        ''' <remarks>Cette propriété est utilisée par l'interface utilisateur pour définir la
        ''' propriété équivalente de la sous-interface (notamment pour le binding).</remarks>
        Public ReadOnly Property Publipostage As IBasePublipostage Implements Core.UI.IHistoriqueEditionsUIWorker.Publipostage
            Get
                Return Me.InternalPublipostage
            End Get
        End Property

        ''' <summary>
        ''' Obtient le <see cref="InterServices.Objets.TypeTiersEnum"/> par défaut à rechercher.
        ''' </summary>
        ''' <value>La valeur <see cref="InterServices.Objets.TypeTiersEnum.Cheptel"/>.</value>
        Public ReadOnly Property TypeTiersDefaut As InterServices.Objets.TypeTiersEnum Implements Core.UI.IHistoriqueEditionsUIWorker.TypeTiersDefaut
            Get
                Return InterServices.Objets.TypeTiersEnum.Cheptel
            End Get
        End Property

        ''' <summary>
        ''' Obtient le <see cref="InterServices.Objets.TiersFilterMode">Filtre des types de tiers</see>
        ''' autorisés pour la recherche ponctuelle.
        ''' </summary>
        ''' <value>Les autorisations dépendent du <see cref="InterServices.Objets.TypeTiersEnum.Cheptel"/> seul.</value>
        Public ReadOnly Property AllowedTiers As InterServices.Objets.TiersFilterMode Implements Core.UI.IHistoriqueEditionsUIWorker.AllowedTiers
            Get
                Return InterServices.Objets.TiersFilterMode.TiersIsCheptelOnly
            End Get
        End Property

        ''' <summary>
        ''' Obtient une valeur indiquant si la champ de sélection du <see cref="Annee"/> de publipostage est disponible.
        ''' </summary>
        ''' <value><c>True</c> si les cheptels des années autre que <see cref="Annee.Annee_en_cours"/> sont accessibles
        ''' par l'application, sinon <c>False</c>.</value>
        Public ReadOnly Property NumTiersEnabled As Boolean Implements Core.UI.IHistoriqueEditionsUIWorker.NumTiersEnabled
            Get
                Return True
            End Get
        End Property

        ''' <summary>
        ''' Charge les informations de l'objet d'édition à partir des informations fournies.
        ''' </summary>
        ''' <param name="editView">Un objet représentant le modèle utilisé pour charger l'édition.</param>
        Public Sub LoadPublipostage(ByVal editView As BaseEditHistoView) Implements Core.UI.IHistoriqueEditionsUIWorker.LoadPublipostage
            ' The null check comes before the cast so a missing view raises ArgumentNullException
            ' naming the parameter.
            If editView Is Nothing Then Throw New ArgumentNullException(NameOf(editView))
            ' The year is read from EditHistoViewElevage, so any other view type makes DirectCast
            ' throw InvalidCastException.
            Me.InternalLoadPublipostage(editView.Modele, DirectCast(editView, Editions.EditHistoViewElevage).Annee)
        End Sub

        ''' <summary>
        ''' Réinitialise le <see cref="IBasePublipostage">publipostage</see> associé à la classe de travail.
        ''' </summary>
        Public Sub ResetPublipostage() Implements Core.UI.IHistoriqueEditionsUIWorker.ResetPublipostage
            Me.InternalResetPublipostage()
        End Sub

        ''' <summary>
        ''' Crée un publipostage pour réediter une édition complète.
        ''' </summary>
        ''' <param name="editView">Un objet de type <see cref="BaseEditHistoView"/> représentant le jeu de données à réimprimer.</param>
        Public Sub Reedition(ByVal editView As BaseEditHistoView) Implements Core.UI.IHistoriqueEditionsUIWorker.Reedition
            Me.InternalReedition(editView)
        End Sub

        ''' <summary>
        ''' Met à jour les informations de l'objet d'édition dans la base de données et retourne le résultat
        ''' de l'opération.
        ''' </summary>
        ''' <param name="editView">Un objet représentant le modèle à sauvegarder en base.</param>
        Public Function UpdateEdition(editView As BaseEditHistoView) As Boolean Implements Core.UI.IHistoriqueEditionsUIWorker.UpdateEdition
            If editView Is Nothing Then Throw New ArgumentNullException(NameOf(editView))
            ' The Boolean result is that of SaveToDatabase. The view must be an
            ' EditHistoViewElevage, or the cast throws.
            Return DirectCast(editView, Editions.EditHistoViewElevage).SaveToDatabase
        End Function

        ''' <summary>
        ''' Recherche dans la base de données les informations de l'organisme fourni
        ''' et retourne la collection en résultant.
        ''' </summary>
        ''' <param name="ti">Un objet implémentant <see cref="InterServices.Objets.Tiers"/> à rechercher.</param>
        ''' <returns>La collection des entités trouvées (peut être vide).</returns>
        Public Function RechercheEditions(ti As InterServices.Objets.Tiers) As Object Implements Core.UI.IHistoriqueEditionsUIWorker.RechercheEditions
            ' ti is passed to Load without a null check here.
            Dim comlCheptel As Editions.EditHistoViewElevageCollection = Editions.EditHistoViewElevageCollection.Load(ti)
            ' Both Nothing and an empty result give a new empty collection, so callers never
            ' receive Nothing.
            If comlCheptel Is Nothing OrElse comlCheptel.Count = 0 Then Return Editions.EditHistoViewElevageCollection.NewInstance
            ' Sorted newest first by DateHeureEdition, so the latest mailing heads the list.
            Return Editions.EditHistoViewElevageCollection.NewInstance(From ed In comlCheptel Order By ed.DateHeureEdition Descending)
        End Function

    End Class

End Namespace
