Namespace GallaTor.Objets.Core

    ''' <summary>An entity of a collection being saved, and what its saving does (<see cref="SaveAction"/>).</summary>
    Public Class UpdatableDataEntityEventArgs
        Inherits EventArgs

        ''' <summary>
        ''' Both fields are set once by the constructor and only read afterwards, so each instance
        ''' keeps one entity and one save action for its whole life.
        ''' </summary>
        Private ReadOnly _Entity As UpdatableDataEntity
        Private ReadOnly _SaveAction As SaveAction

        ''' <summary>
        ''' Stores both arguments without any check, so Entity is Nothing whenever the caller passes
        ''' Nothing.
        ''' </summary>
        Public Sub New(ByVal entity As UpdatableDataEntity, ByVal saveAction As SaveAction)
            _Entity = entity
            _SaveAction = saveAction
        End Sub

        Public ReadOnly Property Entity As UpdatableDataEntity
            Get
                Return _Entity
            End Get
        End Property

        Public ReadOnly Property SaveAction As SaveAction
            Get
                Return _SaveAction
            End Get
        End Property

    End Class

End Namespace
