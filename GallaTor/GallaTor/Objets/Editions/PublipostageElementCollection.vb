Imports System.Runtime.Serialization
Imports GallaTor.Objets.Core

Namespace GallaTor.Objets.Editions

    ''' <summary>
    ''' The elements a publipostage shows (entities to print, documents to remind or waiting for
    ''' an answer) with the ones selected for printing.
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class PublipostageElementCollection(Of T As BaseEntity)
        Inherits BaseEntityCollection(Of T)

        <NonSerialized()>
        Private ReadOnly _Selection As New HashSet(Of T)

        Public Sub New()
            MyBase.New()
        End Sub

        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        ''' <summary>The selected elements, in the order of the collection.</summary>
        Public ReadOnly Property SelectedItems As List(Of T)
            Get
                Return Items.Where(Function(item) _Selection.Contains(item)).ToList()
            End Get
        End Property

        Public ReadOnly Property NombreSelectionne As Integer
            Get
                Return Enumerable.Count(Items, Function(item) _Selection.Contains(item))
            End Get
        End Property

        Public Function IsSelected(ByVal item As T) As Boolean
            Return item IsNot Nothing AndAlso _Selection.Contains(item)
        End Function

        Public Sub SetSelected(ByVal item As T, ByVal selected As Boolean)
            If item Is Nothing Then Return
            If selected Then
                If Contains(item) Then _Selection.Add(item)
            Else
                _Selection.Remove(item)
            End If
        End Sub

        Public Sub SelectAll()
            For Each item As T In Items
                _Selection.Add(item)
            Next
        End Sub

        Public Sub SelectNone()
            _Selection.Clear()
        End Sub

        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            _Selection.Remove(Items(index))
            MyBase.RemoveItem(index)
        End Sub

        Protected Overrides Sub ClearItems()
            _Selection.Clear()
            MyBase.ClearItems()
        End Sub

    End Class

End Namespace
