Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References
Imports GallaTor.UI.Core

Namespace Elevage.UIWorkers

    ''' <summary>
    ''' Classe de travail permettant de manipuler les informations des réponses
    ''' reçues pour les éditions.
    ''' </summary>
    Public NotInheritable Class EnregistreReponsesElevageUIWorker
        Inherits BasePublipostageUIWorker
        Implements Core.UI.IEnregistreReponsesUIWorker

        ''' <summary>
        ''' Obtient l'objet d'édition.
        ''' </summary>
        ''' <value>Un objet représentant le <see cref="IBasePublipostage">publipostage</see>
        ''' actuellement chargé.</value>
        ''' <remarks>Cette propriété est utilisée par l'interface utilisateur pour définir la
        ''' propriété équivalente de la sous-interface (notamment pour le binding).</remarks>
        Public ReadOnly Property Publipostage As IBasePublipostage Implements Core.UI.IEnregistreReponsesUIWorker.Publipostage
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
        Public ReadOnly Property Items As IEntityCollection Implements Core.UI.IEnregistreReponsesUIWorker.Items
            Get
                ' This screen binds to the items awaiting a reply, not to the untyped or reminder
                ' items.
                Return Me.InternalAttenteReponseItems
            End Get
        End Property

        ''' <summary>
        ''' Obtient la collection des modèles d'éditions pour l'année et l'organisme fourni.
        ''' </summary>
        ''' <param name="an">Un objet représentant l'année pour laquelle rechercher les éditions.</param>
        ''' <param name="orga">Un objet implémentant <see cref="IOrganisme"/> pour lequel
        ''' rechercher les éditions.</param>
        ''' <returns>Une collection contenant les modèles d'édition recherchés</returns>
        Public Function LoadEditions(ByVal an As Annee, ByVal orga As InterServices.Objets.Organisme) As Object Implements Core.UI.IEnregistreReponsesUIWorker.LoadEditions
            ' The return is either the template Type (year or organisation missing) or a
            ' collection, so callers must test which one they received.
            If an Is Nothing Or orga Is Nothing Then Return GetType(Editions.ElevageModeleEdition)
            ' Only the fourth of the four flags is True, which selects the list of templates whose
            ' replies are recorded.
            Dim colEditions As Editions.ElevageModeleEditionCollection = Editions.ElevageEditionsCatalogue.NewInstance.GetEditions(an, orga.IdOrganisme, False, False, False, True)
            If colEditions Is Nothing Then Return GetType(Editions.ElevageModeleEdition)
            Dim q = From ed In colEditions Where ed.ShowInList Order By ed.Titre Select ed
            ' An empty filtered list gives an empty collection, not the Type.
            If q Is Nothing OrElse q.Any = False Then Return New Editions.ElevageModeleEditionCollection
            Return New Editions.ElevageModeleEditionCollection(q)
        End Function

        ''' <summary>
        ''' Enregistre le numéro de réponse fourni.
        ''' </summary>
        ''' <param name="codeReponse">Une chaine de caractères représentant le numéro du code réponse.</param>
        Public Sub EnregistreReponse(ByVal codeReponse As String) Implements Core.UI.IEnregistreReponsesUIWorker.EnregistreReponse
            ' The code is passed on as given, with no null or empty check here. The loaded
            ' publipostage must implement ISuiviReponse.
            DirectCast(Me.InternalPublipostage, ISuiviReponse). _
                EnregistreReponse(codeReponse)
        End Sub

        ''' <summary>
        ''' Effectue la recherche des éditions sans réponses pour un département donné.
        ''' </summary>
        ''' <param name="dept">Un objet <see cref="Departement"/> représentant le département. Spécifier Nothing pour tous les départements.</param>
        Public Sub RechercheNonReponse(ByVal dept As Departement) Implements Core.UI.IEnregistreReponsesUIWorker.RechercheNonReponse
            ' Nothing is passed on unchanged, which per the parameter doc means all departments.
            DirectCast(Me.InternalPublipostage, ISuiviReponse). _
                RechercheNonReponse(dept)
        End Sub

        ''' <summary>
        ''' Charge les informations de l'objet d'édition à partir des informations fournies.
        ''' </summary>
        ''' <param name="modele">Un objet représentant le modèle utilisé pour charger l'édition.</param>
        ''' <param name="an">Un objet représentant l'année en cours des données d'édition à charger.</param>
        Public Sub LoadPublipostage(ByVal modele As BaseModeleEdition, ByVal an As Annee) Implements Core.UI.IEnregistreReponsesUIWorker.LoadPublipostage
            MyBase.InternalLoadPublipostage(modele, an)
        End Sub

        ''' <summary>
        ''' Réinitialise le <see cref="IBasePublipostage">publipostage</see> associé à la classe de travail.
        ''' </summary>
        Public Sub ResetPublipostage() Implements Core.UI.IEnregistreReponsesUIWorker.ResetPublipostage
            MyBase.InternalResetPublipostage()
        End Sub

        ''' <summary>
        ''' Crée un publipostage pour réediter une édition complète.
        ''' </summary>
        ''' <param name="editView">Un objet implémentant <see cref="IEditHistoView"/> représentant le jeu de données à réimprimer.</param>
        Public Sub Reedition(ByVal editView As IEditHistoView) Implements Core.UI.IEnregistreReponsesUIWorker.Reedition
            ' This worker accepts any IEditHistoView, while the history worker takes a
            ' BaseEditHistoView.
            MyBase.InternalReedition(editView)
        End Sub

        ''' <summary>
        ''' Sélectionne toutes les lignes de la collection.
        ''' </summary>
        Public Sub SelectAll() Implements Core.UI.IEnregistreReponsesUIWorker.SelectAll
            Me.InternalSelectAll()
        End Sub

        ''' <summary>
        ''' Dés-sélectionne toutes les lignes de la collection.
        ''' </summary>
        Public Sub SelectNone() Implements Core.UI.IEnregistreReponsesUIWorker.SelectNone
            Me.InternalSelectNone()
        End Sub

    End Class

End Namespace
