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

    End Class

End Namespace
