Namespace GallaTor.Objets.Core

    ''' <summary>
    ''' Changement d'état d'une entité par rapport à la base.
    ''' </summary>
    Public Class DataStateChangedEventArgs
        Inherits EventArgs

        Private ReadOnly _OldState As DataState
        Private ReadOnly _NewState As DataState

        ''' <summary>
        ''' The same instance is passed first to the base OnDataStateChanged and then to
        ''' DataStateChanged handlers; both states are kept exactly as given, with no check that
        ''' they differ.
        ''' </summary>
        Public Sub New(ByVal oldState As DataState, ByVal newState As DataState)
            _OldState = oldState
            _NewState = newState
        End Sub

        ''' <summary>
        ''' OldState and NewState are read-only, so every handler sees the same pair of states.
        ''' </summary>
        Public ReadOnly Property OldState As DataState
            Get
                Return _OldState
            End Get
        End Property

        Public ReadOnly Property NewState As DataState
            Get
                Return _NewState
            End Get
        End Property

    End Class

End Namespace
