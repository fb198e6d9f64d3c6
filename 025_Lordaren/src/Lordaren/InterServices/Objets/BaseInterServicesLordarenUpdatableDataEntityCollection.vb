' Base for serializable collections of InterServicesLordarenUpdatableDataEntity whose update
' worker is fixed to InterServicesDataWorker and cannot be overridden by subclasses.
Imports GallaTor.Data
Imports GallaTor.Objets.Core
Imports Lordaren.InterServices.Data

Namespace Lordaren.InterServices.Objets

    <Serializable()>
    <DebuggerStepThrough()>
    Public MustInherit Class BaseInterServicesLordarenUpdatableDataEntityCollection(Of T As InterServicesLordarenUpdatableDataEntity)
        Inherits BaseUpdatableDataEntityCollection(Of T)

        Protected Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Deserialization constructor that derived serializable collections chain to.
        ''' </summary>
        Protected Sub New(info As System.Runtime.Serialization.SerializationInfo,
                          context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

        Protected NotOverridable Overrides ReadOnly Property UpdateDataWorker As DBWorker
            Get
                ' Each read takes the worker's lock and returns the cached instance, or a new one
                ' if the context's server changed.
                Return InterServicesDataWorker.NewInstance
            End Get
        End Property

    End Class

End Namespace
