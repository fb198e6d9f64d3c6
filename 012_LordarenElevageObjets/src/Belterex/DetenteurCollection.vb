' Typed collection of Detenteur entities with no loading logic of its own. Its constructors are
' private, so callers get instances through NewInstance, either empty or filled from an enumerable
' such as a LINQ query over Detenteur objects.
Namespace Belterex

<Serializable()> _
Public NotInheritable Class DetenteurCollection
    Inherits GallaTor.Objets.Core.BaseDataEntityCollection(Of Detenteur)

#Region " Constructeurs "

    Private Sub New()
        MyBase.New()
    End Sub

    Private Sub New( _
    ByVal info As Runtime.Serialization.SerializationInfo, _
    ByVal context As Runtime.Serialization.StreamingContext _
    )
        MyBase.New(info, context)
    End Sub

    <System.Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData( _
    ByVal info As Runtime.Serialization.SerializationInfo, _
    ByVal context As Runtime.Serialization.StreamingContext _
    )
        MyBase.GetObjectData(info, context)
    End Sub

#End Region

#Region " Constructeurs non membres "

    Public Overloads Shared Function NewInstance() As DetenteurCollection
        Return New DetenteurCollection()
    End Function

    ''' <summary>
    ''' The enumerable is consumed by InitializeCollection on a fresh, empty collection.
    ''' </summary>
    Public Overloads Shared Function NewInstance(ByVal queryResult As IEnumerable(Of Detenteur)) As DetenteurCollection
        Dim col As DetenteurCollection

        col = DetenteurCollection.NewInstance()
        col.InitializeCollection(queryResult)
        Return col
    End Function

#End Region

End Class

End Namespace
