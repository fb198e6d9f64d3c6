Imports System.Runtime.Serialization
Imports GallaTor.Objets.Core

Namespace GallaTor.Objets.Editions

    ''' <summary>
    ''' Base of the document models (the templates a publipostage is printed from). Each
    ''' application derives its own model with the details it needs (organisation, years...).
    ''' </summary>
    <Serializable()> _
    Public MustInherit Class BaseModeleEdition
        Inherits SerializableObject

        Protected Sub New()
            MyBase.New()
        End Sub

        ''' <summary>Deserialization constructor.</summary>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

    End Class

End Namespace
