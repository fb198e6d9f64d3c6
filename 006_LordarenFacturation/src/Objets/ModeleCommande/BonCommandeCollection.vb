' Serializable collection of order forms built on the generic base collection. Both constructors
' are private, so instances come only from the two NewInstance factories: one empty and one filled
' from a query result. Serialization passes through to the base class.
Imports System
Imports System.Runtime.Serialization
Imports GallaTor.Objets.Core
Imports GallaTor.Extensions
Imports GallaTor.Extensions.EnumerableExtensions

Namespace Objets.ModeleCommande
<Serializable()> _
Public NotInheritable Class BonCommandeCollection
    Inherits BaseGenericCollection(Of BonCommande)


#Region "  Constructeur  "

    ''' <summary>Renvoi une nouvelle instance d'une NEW collection</summary>
    Private Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Deserialization constructor; the runtime calls it even though it is private.
    ''' </summary>
    Private Sub New(ByVal serializationInfo As SerializationInfo, _
                    ByVal streamingContext As StreamingContext)
        MyBase.New(serializationInfo, streamingContext)
    End Sub

    <System.Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, _
                                        ByVal context As StreamingContext)
        MyBase.GetObjectData(info, context)
    End Sub

    Public Shared Function NewInstance() As BonCommandeCollection
        Return New BonCommandeCollection
    End Function

    Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of BonCommande)) As BonCommandeCollection
        Dim result As New BonCommandeCollection
        ' The query result is handed to the base class to fill the new collection before it is
        ' returned.
        result.InitializeCollection(queryResult)
        Return result
    End Function

#End Region

End Class
End Namespace
