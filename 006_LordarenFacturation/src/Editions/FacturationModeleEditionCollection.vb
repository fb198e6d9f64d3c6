' Serializable, strongly typed dictionary and collection of FacturationModeleEdition that add no
' behaviour of their own: every constructor, the empty one and the one filled from a query result,
' passes straight to its generic base, as does GetObjectData.
Imports System.Runtime.Serialization
Imports GallaTor.Objets.Editions

Namespace Editions
  <Serializable>
  Public NotInheritable Class FacturationModeleEditionDictionary
    Inherits BaseModeleEditionDictionary(Of FacturationModeleEdition)
    Public Sub New()
      MyBase.New()
    End Sub
    Public Sub New(queryResult As IEnumerable(Of FacturationModeleEdition))
      MyBase.New(queryResult)
    End Sub
    ''' <summary>
    ''' Deserialization constructor paired with GetObjectData, so the base dictionary rebuilds its
    ''' own serialized state; the collection defines no such pair.
    ''' </summary>
    Private Sub New(info As SerializationInfo, context As StreamingContext)
      MyBase.New(info, context)
    End Sub
    <System.Security.SecurityCritical>
    Public Overrides Sub GetObjectData(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
      MyBase.GetObjectData(info, context)
    End Sub
  End Class

  <Serializable>
  Public NotInheritable Class FacturationModeleEditionCollection
    Inherits BaseModeleEditionCollection(Of FacturationModeleEdition)
    Public Sub New()
      MyBase.New()
    End Sub
    Public Sub New(queryResult As IEnumerable(Of FacturationModeleEdition))
      MyBase.New(queryResult)
    End Sub
  End Class

End Namespace
