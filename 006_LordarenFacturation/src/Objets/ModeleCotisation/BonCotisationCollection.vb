Imports System.Runtime.Serialization
Imports GallaTor.Objets.Core

Namespace Objets.ModeleCotisation
    ''' <summary>
    ''' Strongly typed, serializable collection of BonCotisation objects that can only be created
    ''' through its NewInstance factories, either empty or filled from a query result.
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class BonCotisationCollection
        Inherits BaseGenericCollection(Of BonCotisation)

        ''' <summary>
        ''' Private constructors: instances come only from NewInstance.
        ''' </summary>
        Private Sub New()
            Call MyBase.New()
        End Sub

        ''' <summary>
        ''' Deserialization constructor. It must stay so that serialization can rebuild the
        ''' collection.
        ''' </summary>
        Private Sub New(ByVal serializationInfo As SerializationInfo, ByVal streamingContext As StreamingContext)
            MyBase.New(serializationInfo, streamingContext)
        End Sub

        <Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(info As SerializationInfo, context As StreamingContext)
            ' Only forwards to the base class, so the serialized data is exactly what the base
            ' collection writes.
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' Shadows hides the base class's NewInstance, so callers get this concrete type and not
        ''' the base collection.
        ''' </summary>
        Public Shared Shadows Function NewInstance() As BonCotisationCollection
            Return New BonCotisationCollection()
        End Function


        Public Shared Shadows Function NewInstance(queryResult As IEnumerable(Of BonCotisation)) As BonCotisationCollection
            Dim obj As New BonCotisationCollection()
            ' The query result goes to InitializeCollection unchanged, so any handling of Nothing
            ' or an empty sequence happens there.
            obj.InitializeCollection(queryResult)
            Return obj
        End Function
    End Class
End Namespace
