Namespace GallaTor.Objets.Core

    ''' <summary>
    ''' Entité modifiable dont l'état par rapport à la base (<see cref="DataState"/>) est notifié
    ''' par <see cref="DataStateChanged"/>.
    ''' </summary>
    Public Interface IUpdatableDataEntity
        Inherits IEntity, IEntitySaveSupport

        ReadOnly Property DataState As DataState

        Event DataStateChanged As EventHandler(Of DataStateChangedEventArgs)

    End Interface

End Namespace
