' Holds GroupeTva items in a serializable collection built on the shared generic base, created
' empty or filled from a query result through the NewInstance factories.
Imports System.Runtime.Serialization
Imports System.Security
Imports GallaTor.Objets.Core

Namespace Objets

  ''' <summary>
  ''' Collection de <see cref="GroupeTva"/>
  ''' </summary>
  <Serializable()> _
  Public NotInheritable Class GroupeTvaCollection
      Inherits BaseGenericCollection(Of GroupeTva)

#Region " Ctor "

    Public Sub New()
      MyBase.New()
    End Sub

#Region " Sérialisation "

    ''' <summary>
    ''' Deserialization constructor, kept private so it is reached only through serialization; the
    ''' state is rebuilt by the base constructor.
    ''' </summary>
    Private Sub New(ByVal serializationInfo As SerializationInfo, ByVal streamingContext As StreamingContext)
      MyBase.New(serializationInfo, streamingContext)
    End Sub

    <SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
      MyBase.GetObjectData(info, context)
    End Sub

#End Region

    Public Shared Shadows Function NewInstance() As GroupeTvaCollection
      Return New GroupeTvaCollection
    End Function

    Public Shared Shadows Function NewInstance(ByVal queryResult As IEnumerable(Of GroupeTva)) As GroupeTvaCollection
      ' An empty collection is built and the sequence is handed to the base InitializeCollection
      ' to fill it.
      Dim col As GroupeTvaCollection = New GroupeTvaCollection
      col.InitializeCollection(queryResult)
      Return col
    End Function

#End Region

  End Class

End Namespace
