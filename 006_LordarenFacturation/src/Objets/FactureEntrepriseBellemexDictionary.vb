Namespace Objets
    ''' <summary>
    ''' Maps each invoice to its BELLEMEX company, keyed by the Facture instance itself rather than
    ''' by its ID.
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class FactureEntrepriseBellemexDictionary : Inherits Dictionary(Of Facture, Bellemex.Objets.EntrepriseBellemex)

#Region " Constructeur - destructeur "

        ''' <summary>
        ''' Crée un nouveau dictionnaire de factures associées à une entreprise BELLEMEX
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            MyBase.New()
        End Sub

#End Region


#Region " Sérialisation "

        ''' <summary>
        ''' This is the special constructor for deserialization, invoqued by the .NET runtime
        ''' </summary>
        ''' <param name="info">The SerializationInfo containing the data to hydrate this object from</param>
        ''' <param name="context">Describes the source and destination of the serialized stream specified by info</param>
        ''' <remarks></remarks>
        Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            ' Dictionary implements ISerializable, so the runtime needs this constructor to
            ' rebuild the dictionary.
            MyBase.New(info, context)
        End Sub


        <System.Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

    End Class
End Namespace
