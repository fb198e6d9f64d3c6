Imports System.Runtime.Serialization

Namespace GallaTor.Objets.Core

    ''' <summary>
    ''' Collection liable d'entités métier.
    ''' </summary>
    <Serializable()>
    Public MustInherit Class BaseEntityCollection(Of T As BaseEntity)
        Inherits BaseGenericCollection(Of T)
        Implements IEntityCollection

        Protected Sub New()
            MyBase.New()
        End Sub

        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        Public ReadOnly Property ItemType As Type Implements IEntityCollection.ItemType
            Get
                Return GetType(T)
            End Get
        End Property

        ''' <summary>
        ''' Position de l'élément d'identifiant <paramref name="objectId"/> (voir
        ''' <see cref="BaseEntity.ObjectId"/>), -1 s'il n'est pas dans la collection.
        ''' </summary>
        Public Function FindObjectIndexByGuid(ByVal objectId As String) As Integer
            For i As Integer = 0 To Count - 1
                If Items(i) IsNot Nothing AndAlso Items(i).ObjectId = objectId Then Return i
            Next
            Return -1
        End Function

        ''' <summary>
        ''' L'élément d'identifiant <paramref name="objectId"/> ; absent, Nothing, ou une
        ''' KeyNotFoundException avec <paramref name="throwIfNotFound"/>.
        ''' </summary>
        Public Function FindObjectByGuid(ByVal objectId As String, ByVal throwIfNotFound As Boolean) As T
            Dim index As Integer = FindObjectIndexByGuid(objectId)
            If index >= 0 Then Return Items(index)
            If throwIfNotFound Then Throw New KeyNotFoundException(String.Format(Globalization.CultureInfo.CurrentCulture, "Aucun élément d'identifiant {0} dans la liste.", objectId))
            Return Nothing
        End Function

        ''' <summary>
        ''' Reporte dans la collection ce qui a été fait sur une copie d'un de ses éléments (retrouvé
        ''' par <see cref="BaseEntity.ObjectId"/>) : une création l'ajoute, une modification remplace
        ''' l'élément, une suppression le retire ; les autres actions ne changent rien. Ce report est
        ''' une mise à jour de synchronisation (un élément retiré n'est pas à supprimer en base).
        ''' </summary>
        Public Sub UpdateElement(ByVal element As T, ByVal action As ActionRealiseSurObjet)
            If element Is Nothing Then Throw New ArgumentNullException(NameOf(element))
            Dim index As Integer = FindObjectIndexByGuid(element.ObjectId)
            BeginMajSync()
            Try
                Select Case action
                    Case ActionRealiseSurObjet.Creation
                        If index = -1 Then Add(element) Else Me(index) = element
                    Case ActionRealiseSurObjet.Modification
                        If index = -1 Then Throw New UpdateEntityCollectionException(Of T)(element, action)
                        Me(index) = element
                    Case ActionRealiseSurObjet.Suppression
                        If index = -1 Then Throw New UpdateEntityCollectionException(Of T)(element, action)
                        RemoveAt(index)
                End Select
            Finally
                EndMajSync()
            End Try
        End Sub

        ' Donnée libre associée à la collection (non sérialisée).
        <NonSerialized()>
        Private _Tag As Object

        Public Property Tag As Object
            Get
                Return _Tag
            End Get
            Set(ByVal value As Object)
                _Tag = value
            End Set
        End Property

        ''' <summary>
        ''' Les éléments sélectionnés (<see cref="BaseEntity.Selected"/>), dans l'ordre de la
        ''' collection (une nouvelle liste à chaque lecture).
        ''' </summary>
        Public ReadOnly Property SelectedItems As List(Of T)
            Get
                Return Items.Where(Function(item) item IsNot Nothing AndAlso item.Selected).ToList()
            End Get
        End Property

        ''' <summary>Le nombre d'éléments sélectionnés.</summary>
        Public ReadOnly Property NombreTotalSelectionne As Integer
            Get
                Return Items.Where(Function(item) item IsNot Nothing AndAlso item.Selected).Count()
            End Get
        End Property

        Public Sub SelectAll()
            For Each item As T In Items
                If item IsNot Nothing Then item.Selected = True
            Next
        End Sub

        Public Sub SelectNone()
            For Each item As T In Items
                If item IsNot Nothing Then item.Selected = False
            Next
        End Sub

        ''' <summary>
        ''' Ajoute les éléments de <paramref name="collection"/>, dans leur ordre.
        ''' </summary>
        Public Sub AddRange(ByVal collection As IEnumerable(Of T))
            If collection Is Nothing Then Throw New ArgumentNullException("collection")
            For Each item As T In collection.ToList()
                Add(item)
            Next
        End Sub

        ''' <summary>
        ''' Déplace <paramref name="item"/> d'une place vers le début (Up) ou la fin (Down) de la
        ''' collection ; rien au bord de la collection ni pour un élément absent.
        ''' </summary>
        Public Overridable Sub MoveItem(ByVal item As T, ByVal direction As CollectionItemMovingDirection)
            Dim index As Integer = IndexOf(item)
            If index < 0 Then Return
            Dim cible As Integer = If(direction = CollectionItemMovingDirection.Up, index - 1, index + 1)
            If cible < 0 OrElse cible >= Count Then Return
            Me(index) = Me(cible)
            Me(cible) = item
        End Sub

    End Class

End Namespace
