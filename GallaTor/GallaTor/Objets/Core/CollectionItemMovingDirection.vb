Namespace GallaTor.Objets.Core

    ''' <summary>
    ''' Way an element moves in its collection (see <see cref="BaseEntityCollection(Of T).MoveItem"/>):
    ''' one place towards the start (Up) or the end (Down).
    ''' </summary>
    Public Enum CollectionItemMovingDirection
        Up = 0
        Down = 1
    End Enum

End Namespace
