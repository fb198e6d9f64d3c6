' A typed collection of InfoAnneeCL with no database loading of its own. Its constructors are
' private, so instances come only from the NewInstance factories: one creates an empty collection
' and the other fills one from an existing sequence. Binary serialization is passed straight
' through to BaseEntityCollection.
Imports GallaTor.Objets.Core

Namespace Elevage.Objets.ControlePerfLait

    <Serializable()> _
    Public NotInheritable Class InfoAnneeCLCollection
        Inherits BaseEntityCollection(Of InfoAnneeCL)

#Region " Constructeur "

        Private Sub New()
            MyBase.New()
        End Sub

        Private Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

#End Region

#Region " Méthodes & Fonctions "

#Region "Objet métier"

#Region " Sérialisation binaire "

        <Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#End Region

#Region " Fabriques & Chargements "

        Public Shared Function NewInstance() As InfoAnneeCLCollection
            Return New InfoAnneeCLCollection
        End Function

        ''' <summary>
        ''' Copies the given sequence into a new collection through InitializeCollection.
        ''' </summary>
        Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of InfoAnneeCL)) As InfoAnneeCLCollection
            Dim col As InfoAnneeCLCollection = NewInstance()
            col.InitializeCollection(queryResult)
            Return col
        End Function

#End Region

#End Region

    End Class

End Namespace
