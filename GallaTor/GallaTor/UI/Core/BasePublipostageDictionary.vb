Imports System.Runtime.Serialization

Namespace GallaTor.UI.Core

    ''' <summary>
    ''' Maps an organisation code to the publipostage (mail-merge) class used for it, so a screen
    ''' can create the right publipostage for the organisation at hand.
    ''' </summary>
    <Serializable()> _
    Public MustInherit Class BasePublipostageDictionary
        Inherits Dictionary(Of String, Type)

        Protected Sub New()
            MyBase.New()
        End Sub

        ''' <summary>Deserialization constructor.</summary>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

    End Class

End Namespace
