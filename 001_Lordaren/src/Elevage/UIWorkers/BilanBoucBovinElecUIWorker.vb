Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References
Imports GallaTor.UI.Core
Imports Lordaren.Elevage.Objets.Statistiques

Namespace Elevage.UIWorkers

    ''' <summary>
    ''' Classe de travail permettant d'effectuer l'édition du bilan annuel
    ''' des boucles de bovins électroniques au formats Excel et PDF.
    ''' </summary>
    Public NotInheritable Class BilanBoucBovinElecUIWorker
        Inherits BasePublipostageUIWorker
        Implements IBilanBoucBovinElecUIWorker

        ''' <summary>
        ''' Initialise une nouvelle instance de <see cref="BilanBoucBovinElecUIWorker"/>.
        ''' </summary>
        Public Sub New(ByVal listeBoublesElecPublipostageType As Type)
            ' The type is checked first because a missing type would otherwise surface as a less
            ' clear failure inside the base loader.
            If listeBoublesElecPublipostageType Is Nothing Then Throw New ArgumentNullException(NameOf(listeBoublesElecPublipostageType))
            ' The year comes from the clock once, at construction. A worker kept open across New
            ' Year keeps the year it was created with.
            Me.InternalLoadPublipostage(listeBoublesElecPublipostageType, New Annee(Date.Now))
        End Sub

#Region "Implémentation de l'interface IBilanBoucBovinElecUIWorker"

        ''' <summary>
        ''' Obtient l'objet d'édition des bilans de boucles électroniques.
        ''' </summary>
        ''' <returns>Un objet <see cref="BaseOfficeInteropPublipostage(Of T)"/> des bilans de boucles électroniques.</returns>
        Public ReadOnly Property Publipostage As BaseOfficeInteropPublipostage(Of BilanBoucBovinElec) Implements IBilanBoucBovinElecUIWorker.Publipostage
            Get
                ' DirectCast throws InvalidCastException if the type given to the constructor
                ' loaded a publipostage of another element type.
                Return DirectCast(Me.InternalPublipostage, BaseOfficeInteropPublipostage(Of BilanBoucBovinElec))
            End Get
        End Property

        ''' <summary>
        ''' Obtient la collection des objets métier sélectionnés pour l'édition ou les exports.
        ''' </summary>
        ''' <returns>Un objet implémentant la collection des bilans annuels.</returns>
        Public ReadOnly Property Items As IEntityCollection Implements IBilanBoucBovinElecUIWorker.Items
            Get
                Return Me.InternalUntypedItems
            End Get
        End Property

        ''' <summary>
        ''' Ajoute l'objet spécifié à la l'objet d'édition.
        ''' </summary>
        ''' <param name="entity">Un objet de type <see cref="BilanBoucBovinElec"/> à ajouter.</param>
        Public Sub Ajouter(ByVal entity As BilanBoucBovinElec) Implements IBilanBoucBovinElecUIWorker.Ajouter
            ' A Nothing entity is ignored silently rather than rejected.
            If entity IsNot Nothing Then
                ' The loaded publipostage must implement IEditionPonctuelle(Of
                ' BilanBoucBovinElec), or this cast throws.
                DirectCast(Me.InternalPublipostage, IEditionPonctuelle(Of BilanBoucBovinElec)).AjouterElement(entity)
            End If
        End Sub

        ''' <summary>
        ''' Supprime l'objet spécifié de la l'objet d'édition.
        ''' </summary>
        ''' <param name="entity">Un objet de type <see cref="BilanBoucBovinElec"/> à supprimer.</param>
        Public Sub Supprimer(entity As BilanBoucBovinElec) Implements IBilanBoucBovinElecUIWorker.Supprimer
            If entity IsNot Nothing Then
                DirectCast(Me.InternalPublipostage, IEditionPonctuelle(Of BilanBoucBovinElec)).SupprimerElement(entity)
            End If
        End Sub

        ''' <summary>
        ''' Sélectionne toutes les lignes de la collection.
        ''' </summary>
        Public Sub SelectAll() Implements IBilanBoucBovinElecUIWorker.SelectAll
            Me.InternalSelectAll()
        End Sub

        ''' <summary>
        ''' Dés-sélectionne toutes les lignes de la collection.
        ''' </summary>
        Public Sub SelectNone() Implements IBilanBoucBovinElecUIWorker.SelectNone
            Me.InternalSelectNone()
        End Sub

#End Region

    End Class

End Namespace
