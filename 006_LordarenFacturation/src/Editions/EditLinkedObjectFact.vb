' Links an edition to an external object by id and type. The base class stores the type as an
' integer, and this class exposes it as the LinkedObject enumeration.
Imports GallaTor.Objets
Imports GallaTor.Objets.Editions

Namespace Editions

    <Serializable()>
    Public NotInheritable Class EditLinkedObjectFact
        Inherits BaseEditLinkedObject

        Public Sub New(id As Integer, type As LinkedObject)
            MyBase.New(id, type)
        End Sub

        Private Sub New(info As Runtime.Serialization.SerializationInfo, context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

        <System.Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(info As Runtime.Serialization.SerializationInfo,
                                           context As Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' Shadows the base integer property: the setter stores the enum's integer value and the
        ''' getter casts it back. Code that goes through the base type still sees the integer.
        ''' </summary>
        Public Shadows Property TypeObjet As LinkedObject
            Set(typeObj As LinkedObject)
                MyBase.TypeObjet = CInt(typeObj)
            End Set
            Get
                Return CType(MyBase.TypeObjet, LinkedObject)
            End Get
        End Property

    End Class

End Namespace
