Namespace Objets
    ''' <summary>
    ''' Dictionnaire de factures, où la clé d'indexage est l'ID de facture
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public NotInheritable Class FactureDictionary : Inherits Dictionary(Of Integer, Facture)

        Public Sub New()
            MyBase.New()
        End Sub

        Public Overloads Sub Add(ByVal fact As Facture)
            If (fact Is Nothing) Then
                Throw (New ArgumentNullException("fact"))
            End If

            ' Duplicate IDs are ignored: the first invoice stays and no exception is raised. The
            ' inherited Add(key, value) overload is still available and throws on a duplicate.
            If Not Me.ContainsKey(fact.IdFacture) Then
                MyBase.Add(fact.IdFacture, fact)
            End If
        End Sub


        ''' <summary>
        ''' This is the special constructor for deserialization, invoqued by the .NET runtime
        ''' </summary>
        ''' <param name="info">The SerializationInfo containing the data to hydrate this object from</param>
        ''' <param name="context">Describes the source and destination of the serialized stream specified by info</param>
        ''' <remarks></remarks>
        Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            ' Dictionary implements ISerializable, so this constructor is required to deserialize
            ' the subclass.
            MyBase.New(info, context)
        End Sub


        <System.Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

    End Class
End Namespace
