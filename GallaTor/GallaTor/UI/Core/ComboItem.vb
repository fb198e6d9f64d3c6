Namespace GallaTor.UI.Core

    ''' <summary>
    ''' One entry of a combo list: the value it stands for (<see cref="Id"/>), the text shown
    ''' (<see cref="Description"/>) and, when given, the object behind it (<see cref="Model"/>).
    ''' Combos bind with ValueMember "Id" and DisplayMember "Description".
    ''' </summary>
    Public Class ComboItem(Of TId, TDescription)
        Implements IComboBindableItem

        Private ReadOnly _Id As TId
        Private ReadOnly _Description As TDescription
        Private ReadOnly _Model As Object

        Public Sub New(ByVal id As TId, ByVal description As TDescription)
            Me.New(id, description, Nothing)
        End Sub

        Public Sub New(ByVal id As TId, ByVal description As TDescription, ByVal model As Object)
            _Id = id
            _Description = description
            _Model = model
        End Sub

        Public ReadOnly Property Id() As TId
            Get
                Return _Id
            End Get
        End Property

        Public ReadOnly Property Description() As TDescription
            Get
                Return _Description
            End Get
        End Property

        ''' <summary>The object the entry stands for, Nothing when only an id was given.</summary>
        Public ReadOnly Property Model() As Object Implements IComboBindableItem.Model
            Get
                Return _Model
            End Get
        End Property

        Public Overrides Function ToString() As String
            If _Description Is Nothing Then Return String.Empty
            Return _Description.ToString()
        End Function

    End Class

End Namespace
