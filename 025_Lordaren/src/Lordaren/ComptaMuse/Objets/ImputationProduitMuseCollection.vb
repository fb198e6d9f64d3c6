' Typed collection of ImputationProduitMuse entities whose constructors are private, so instances
' come only from the NewInstance factories or from deserialization. The second factory builds an
' empty collection and hands the query result to the base InitializeCollection.
Imports GallaTor.Objets.Core

Namespace Lordaren.ComptaMuse.Objets

#Region " ImputationProduitMuseCollection "

    <Serializable()> _
    Public NotInheritable Class ImputationProduitMuseCollection : Inherits BaseDataEntityCollection(Of ImputationProduitMuse)

#Region " Constructeurs privés "

        Private Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' The serialization constructor and GetObjectData only forward to the base class; the
        ''' collection declares no state of its own to serialize.
        ''' </summary>
        Private Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

        <Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region " Creational "

        Public Overloads Shared Function NewInstance() As ImputationProduitMuseCollection
            Return New ImputationProduitMuseCollection()
        End Function

        Public Overloads Shared Function NewInstance(queryResult As IEnumerable(Of ImputationProduitMuse)) As ImputationProduitMuseCollection
            Dim result As ImputationProduitMuseCollection = ImputationProduitMuseCollection.NewInstance()
            result.InitializeCollection(queryResult)
            Return result
        End Function

#End Region

    End Class

#End Region

End Namespace
