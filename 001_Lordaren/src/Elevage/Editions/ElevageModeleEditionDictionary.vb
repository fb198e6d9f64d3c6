' Serializable, non-inheritable dictionary of ElevageModeleEdition entries. Its three constructors
' all forward to BaseModeleEditionDictionary: an empty one, one filled from a query result, and
' the private one used by runtime deserialization.
Imports System.Runtime.Serialization
Imports GallaTor.Objets.Editions

Namespace Elevage.Editions
    <Serializable()>
    Public NotInheritable Class ElevageModeleEditionDictionary
        Inherits BaseModeleEditionDictionary(Of ElevageModeleEdition)

#Region "Constructeurs"

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal queryResult As IEnumerable(Of ElevageModeleEdition))
            MyBase.New(queryResult)
        End Sub

        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

#End Region

    End Class
End Namespace
