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

    End Class

End Namespace
