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
