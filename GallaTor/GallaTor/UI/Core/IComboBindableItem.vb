Namespace GallaTor.UI.Core

    ''' <summary>
    ''' An entry that a combo can be bound to, whatever the types of its id and text
    ''' (every <see cref="ComboItem(Of TId, TDescription)"/>).
    ''' </summary>
    Public Interface IComboBindableItem

        ''' <summary>The object the entry stands for, Nothing when only an id was given.</summary>
        ReadOnly Property Model() As Object

    End Interface

End Namespace
