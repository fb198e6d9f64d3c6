' Exception type derived from LordarenException that adds no members. Its four constructors
' forward a message, an inner exception or serialization data to the base; the private one is used
' when an instance is deserialized.
Imports System.Runtime.Serialization
Imports Lordaren.Core.Objets

Namespace Lordaren.InterServices.Objets

   <Serializable()>
   Public NotInheritable Class TiersLoaderException

      Inherits LordarenException


      Public Sub New()

         MyBase.New()

      End Sub

      Public Sub New(ByVal message As String)

         MyBase.New(message)

      End Sub

      Public Sub New(ByVal message As String, ByVal innerException As Exception)

         MyBase.New(message, innerException)

      End Sub

      Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

         MyBase.New(info, context)

      End Sub

   End Class

End Namespace
